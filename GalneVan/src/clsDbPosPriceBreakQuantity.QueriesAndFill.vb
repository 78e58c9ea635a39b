' Reads rows of the PosPriceBreakQuantity table into DataSets through a set of near-identical
' shared query helpers that differ only in filter style, sort and connection handling. The
' GetDataSet* and GetRecord* functions run on a connection and transaction the caller supplies and
' return a new clsDsPosPriceBreakQuantity. The Fill* subs open their own connection from
' g_strConnectionString and load into a DataSet the caller passes in. The ParamArray variants turn
' each SqlParameter's name into a column filter joined with AND. Every method runs inside a
' modPerformance.TraceObject that is handed any exception before it is rethrown.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPriceBreakQuantity

    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsPosPriceBreakQuantity

        ' The Using disposes the trace object on every exit path, including the rethrows in both
        ' Catch blocks.
        Using [to] As New modPerformance.TraceObject

            Try

                Dim strSelect As String
                Dim spParam As SqlParameter

                Dim lstWhere As New List(Of String)

                strSelect = _
                    "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] " & _
                    "FROM [PosPriceBreakQuantity]"

                ' One WHERE term is added per parameter, in the order the caller passed them.
                For Each spParam In aspParams

                    ' The name doubles as a column name and a placeholder, so it must carry the
                    ' '@'. This throw is inside the Try, so the caller receives it wrapped by the
                    ' general Catch below, with this text after the method prefix.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Trim strips '@' from both ends, so "@Active" yields "[Active] = @Active".
                    ' Two parameters, @PriceBreakID and @Active, become "[PriceBreakID] =
                    ' @PriceBreakID AND [Active] = @Active".
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)

                Next

                ' Skipping the WHERE when the list is empty keeps the SQL valid for an empty
                ' ParamArray; the query then selects the whole table.
                If lstWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                ' strOrderBy is appended verbatim and must be a valid ORDER BY list, such as
                ' "[BreakQuantity] DESC".
                strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' ADO.NET requires the command's transaction to be the one pending on the
                ' connection, so stTransaction must belong to scConnection, or be Nothing when
                ' none is open.
                Using cmSelect As New SqlCommand(strSelect, scConnection, stTransaction)

                    ' CommandTimeout is in seconds, so a query that runs longer than a minute
                    ' fails with a SqlException, which the general Catch wraps.
                    cmSelect.CommandTimeout = 60

                    ' The same SqlParameter objects the caller built are attached here and supply
                    ' the values for the placeholders written into the WHERE text. ADO.NET lets a
                    ' parameter belong to only one collection at a time.
                    cmSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmSelect)

                        Dim ds As New clsDsPosPriceBreakQuantity()

                        ' The source table name decides which table in the DataSet receives the
                        ' rows; a table that is not already there is created under that name. If
                        ' the connection is closed, Fill opens it and closes it again afterwards.
                        daAdapter.Fill(ds, "PosPriceBreakQuantity")

                        ' An empty result still returns a DataSet, not Nothing, so callers check
                        ' the row count rather than testing for Nothing.
                        GetDataSetSort = ds

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ' The abort is logged and rethrown unchanged instead of being wrapped, so it
                ' reaches the caller as a ThreadAbortException.
                [to].Exception(ex)
                Throw

            Catch ex As Exception
                ' Every other failure, including the '@' check above, becomes an
                ' ApplicationException that keeps the original as InnerException and repeats its
                ' message after the prefix.
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Same filter building as GetDataSetSort, except that string values are compared with LIKE.
    ''' The result has no ORDER BY, so row order is whatever SQL Server returns.
    ''' </summary>
    Friend Shared Function GetDataSetLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsPosPriceBreakQuantity

        Using [to] As New modPerformance.TraceObject

            Try

                Dim strSelect As String
                Dim spParam As SqlParameter

                Dim lstWhere As New List(Of String)

                strSelect = _
                    "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] " & _
                    "FROM [PosPriceBreakQuantity]"

                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The operator is chosen from the runtime type of Value, not from the column.
                    ' A String such as "10%" gives "[Col] LIKE @Col", so the caller supplies any
                    ' wildcards, and a value without wildcards must match in full. Guid, numeric,
                    ' Boolean and other non-string values get "=".
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If

                Next

                If lstWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                ' The WHERE text is complete here, so the command is built once with it and the
                ' caller's connection and transaction.
                Using cmSelect As New SqlCommand(strSelect, scConnection, stTransaction)

                    cmSelect.CommandTimeout = 60

                    cmSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmSelect)

                        Dim ds As New clsDsPosPriceBreakQuantity()

                        daAdapter.Fill(ds, "PosPriceBreakQuantity")

                        GetDataSetLike = ds

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                [to].Exception(ex)
                Throw

            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Combines the LIKE-or-equals filter of GetDataSetLike with the optional ORDER BY of
    ''' GetDataSetSort. The sort text goes into the SQL as given.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsPosPriceBreakQuantity

        Using [to] As New modPerformance.TraceObject

            Try

                Dim strSelect As String
                Dim spParam As SqlParameter

                Dim lstWhere As New List(Of String)

                strSelect = _
                    "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] " & _
                    "FROM [PosPriceBreakQuantity]"

                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' A parameter whose Value is a String becomes a LIKE term and any other type
                    ' becomes an equality term. Both kinds can be mixed in one call, joined with
                    ' AND.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If

                Next

                If lstWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                ' ORDER BY (SELECT NULL) is the T-SQL way to state that no particular order is
                ' wanted. It keeps the statement valid when strOrderBy is Nothing or "".
                strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmSelect As New SqlCommand(strSelect, scConnection, stTransaction)

                    cmSelect.CommandTimeout = 60

                    cmSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmSelect)

                        Dim ds As New clsDsPosPriceBreakQuantity()

                        daAdapter.Fill(ds, "PosPriceBreakQuantity")

                        GetDataSetLikeSort = ds

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                [to].Exception(ex)
                Throw

            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Looks up rows by a single PriceBreakQuantityID. The returned DataSet holds no rows when the
    ''' ID is not found, for example Guid.Empty when no such row exists.
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, guidPriceBreakQuantityID As Guid) As clsDsPosPriceBreakQuantity

        Using [to] As New modPerformance.TraceObject

            Try

                Dim strSelect As String

                strSelect = _
                    "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] " & _
                    "FROM [PosPriceBreakQuantity] " & _
                    "WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"

                Using cmSelect As New SqlCommand(strSelect, scConnection, stTransaction)

                    cmSelect.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the Guid, so the parameter is sent as
                    ' uniqueidentifier.
                    cmSelect.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)

                    Using daAdapter As New SqlDataAdapter(cmSelect)

                        Dim ds As New clsDsPosPriceBreakQuantity()

                        ' The query and the loading are the same as in GetRecord(Guid); only the
                        ' method name in the error text differs.
                        daAdapter.Fill(ds, "PosPriceBreakQuantity")

                        GetDataSet = ds

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                [to].Exception(ex)
                Throw

            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Same query as GetDataSet(Guid) but with GetRecord in the error text. The ID is bound as a
    ''' parameter, not concatenated into the SQL.
    ''' </summary>
    Friend Shared Function GetRecord(scConnection As SqlConnection, stTransaction As SqlTransaction, guidPriceBreakQuantityID As Guid) As clsDsPosPriceBreakQuantity

        Using [to] As New modPerformance.TraceObject

            Try

                Dim strSelect As String

                strSelect = _
                    "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] " & _
                    "FROM [PosPriceBreakQuantity] " & _
                    "WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"

                Using cmSelect As New SqlCommand(strSelect, scConnection, stTransaction)

                    cmSelect.CommandTimeout = 60

                    cmSelect.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)

                    Using daAdapter As New SqlDataAdapter(cmSelect)

                        Dim ds As New clsDsPosPriceBreakQuantity()

                        daAdapter.Fill(ds, "PosPriceBreakQuantity")

                        GetRecord = ds

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                [to].Exception(ex)
                Throw

            Catch ex As Exception
                [to].Exception(ex)
                ' The prefix names GetRecord so the wrapped error shows which lookup failed.
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetRecord: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Overload of GetRecord that filters on any columns named by the parameters, with exact "="
    ''' matching. Unlike the Guid overload, passing no parameters returns every row in the table.
    ''' </summary>
    Friend Shared Function GetRecord(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsPosPriceBreakQuantity

        Using [to] As New modPerformance.TraceObject

            Try

                Dim strSelect As String
                Dim spParam As SqlParameter

                Dim lstWhere As New List(Of String)

                strSelect = _
                    "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] " & _
                    "FROM [PosPriceBreakQuantity]"

                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)

                Next

                ' When aspParams is empty, no WHERE is added and the whole table is selected.
                If lstWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using cmSelect As New SqlCommand(strSelect, scConnection, stTransaction)

                    cmSelect.CommandTimeout = 60

                    cmSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmSelect)

                        Dim ds As New clsDsPosPriceBreakQuantity()

                        daAdapter.Fill(ds, "PosPriceBreakQuantity")

                        GetRecord = ds

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                [to].Exception(ex)
                Throw

            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetRecord: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Record-style lookup that matches string values with LIKE and other values with "=". A string
    ''' pattern such as "%" can match many rows, so the DataSet may hold more than one row.
    ''' </summary>
    Friend Shared Function GetRecordLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsPosPriceBreakQuantity

        Using [to] As New modPerformance.TraceObject

            Try

                Dim strSelect As String
                Dim spParam As SqlParameter

                Dim lstWhere As New List(Of String)

                strSelect = _
                    "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] " & _
                    "FROM [PosPriceBreakQuantity]"

                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Same type-based choice as in the other Like methods: a String Value gets
                    ' LIKE, anything else gets "=".
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If

                Next

                If lstWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using cmSelect As New SqlCommand(strSelect, scConnection, stTransaction)

                    cmSelect.CommandTimeout = 60

                    cmSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmSelect)

                        Dim ds As New clsDsPosPriceBreakQuantity()

                        daAdapter.Fill(ds, "PosPriceBreakQuantity")

                        GetRecordLike = ds

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                [to].Exception(ex)
                Throw

            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetRecord: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Loads every row of the table, unfiltered and unsorted, into the DataSet the caller passes
    ''' in. No transaction is used, because the sub opens and owns a separate connection.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet)

        ' The trace object wraps the whole call, including opening the connection.
        Using [to] As New modPerformance.TraceObject

            Try

                Dim strSelect As String

                strSelect = _
                    "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] " & _
                    "FROM [PosPriceBreakQuantity]"

                ' g_strConnectionString must already be set before any Fill* sub runs, because
                ' each one opens a fresh connection from it.
                Using cnConnection As New SqlConnection(g_strConnectionString)

                    cnConnection.Open()

                    Using cmSelect As New SqlCommand(strSelect, cnConnection)

                        cmSelect.CommandTimeout = 60

                        Using daAdapter As New SqlDataAdapter(cmSelect)

                            ' Rows go into the "PosPriceBreakQuantity" table of the caller's
                            ' DataSet. If the table already holds rows, the adapter adds to them
                            ' instead of replacing them, merging by key only when the table has a
                            ' primary key.
                            daAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")

                        End Using

                    End Using

                    ' The explicit Close only runs on success; on an exception the Using block
                    ' still closes the connection when it disposes it.
                    cnConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                [to].Exception(ex)
                Throw

            Catch ex As Exception
                [to].Exception(ex)
                ' All Fill* subs wrap failures with the same "Fill" prefix, so the wrapped message
                ' does not show which variant failed.
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Loads all rows into the supplied data set, ordered by strOrderBy. strOrderBy is appended
    ''' verbatim, so it must be a valid ORDER BY list.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String)

        ' The trace object is disposed on every exit, including the rethrows below.
        Using [to] As New modPerformance.TraceObject

            Try

                Dim strSelect As String

                ' The ORDER BY fallback follows the same rule as in the other sorted methods:
                ' empty or Nothing means (SELECT NULL).
                strSelect = _
                    "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] " & _
                    "FROM [PosPriceBreakQuantity] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cnConnection As New SqlConnection(g_strConnectionString)

                    cnConnection.Open()

                    Using cmSelect As New SqlCommand(strSelect, cnConnection)

                        cmSelect.CommandTimeout = 60

                        Using daAdapter As New SqlDataAdapter(cmSelect)

                            daAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")

                        End Using

                    End Using

                    cnConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                [to].Exception(ex)
                Throw

            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Parameterised Fill: builds "=" terms from the parameter names, as GetRecord does, but loads
    ''' into the caller's DataSet over its own connection.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, ParamArray aspParams As SqlParameter())

        Using [to] As New modPerformance.TraceObject

            Try

                Dim strSelect As String
                Dim spParam As SqlParameter

                Dim lstWhere As New List(Of String)

                strSelect = _
                    "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] " & _
                    "FROM [PosPriceBreakQuantity]"

                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The column name comes from the parameter name, so "@PriceBreakID" with a
                    ' Guid value adds "[PriceBreakID] = @PriceBreakID".
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)

                Next

                If lstWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using cnConnection As New SqlConnection(g_strConnectionString)

                    cnConnection.Open()

                    Using cmSelect As New SqlCommand(strSelect, cnConnection)

                        cmSelect.CommandTimeout = 60

                        ' The values are bound only now, after the connection is open, because the
                        ' command is created inside the connection's Using block.
                        cmSelect.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlDataAdapter(cmSelect)

                            daAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")

                        End Using

                    End Using

                    cnConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                [to].Exception(ex)
                Throw

            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Filtered and sorted variant of Fill: equality terms from the parameters, then the caller's
    ''' ORDER BY text. An empty ParamArray combined with an empty strOrderBy loads the whole table
    ''' in no particular order.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams As SqlParameter())

        Using [to] As New modPerformance.TraceObject

            Try

                Dim strSelect As String
                Dim spParam As SqlParameter

                Dim lstWhere As New List(Of String)

                strSelect = _
                    "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] " & _
                    "FROM [PosPriceBreakQuantity]"

                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)

                Next

                If lstWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                ' The sort clause must come after the WHERE, which is why it is appended only once
                ' the filter terms are joined.
                strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cnConnection As New SqlConnection(g_strConnectionString)

                    cnConnection.Open()

                    Using cmSelect As New SqlCommand(strSelect, cnConnection)

                        cmSelect.CommandTimeout = 60

                        cmSelect.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlDataAdapter(cmSelect)

                            daAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")

                        End Using

                    End Using

                    cnConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                [to].Exception(ex)
                Throw

            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fill variant that uses LIKE for String values and "=" for others. It opens its own
    ''' connection and has no sort.
    ''' </summary>
    Friend Shared Sub FillLike(dsDataSet As DataSet, ParamArray aspParams As SqlParameter())

        Using [to] As New modPerformance.TraceObject

            Try

                Dim strSelect As String
                Dim spParam As SqlParameter

                Dim lstWhere As New List(Of String)

                strSelect = _
                    "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] " & _
                    "FROM [PosPriceBreakQuantity]"

                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Only the runtime type of Value decides the operator. A numeric value passed
                    ' as a String, such as "5", would therefore get LIKE and not "=".
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If

                Next

                If lstWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using cnConnection As New SqlConnection(g_strConnectionString)

                    cnConnection.Open()

                    Using cmSelect As New SqlCommand(strSelect, cnConnection)

                        cmSelect.CommandTimeout = 60

                        cmSelect.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlDataAdapter(cmSelect)

                            daAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")

                        End Using

                    End Using

                    ' The connection is closed here on success; the Using block covers the failure
                    ' path.
                    cnConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                [to].Exception(ex)
                Throw

            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Most general Fill variant: a LIKE-or-equals filter, an optional ORDER BY and a self-opened
    ''' connection. Loading behaves as in the other Fill subs, adding to any rows the caller's
    ''' DataSet already holds.
    ''' </summary>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams As SqlParameter())

        Using [to] As New modPerformance.TraceObject

            Try

                Dim strSelect As String
                Dim spParam As SqlParameter

                Dim lstWhere As New List(Of String)

                strSelect = _
                    "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] " & _
                    "FROM [PosPriceBreakQuantity]"

                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' As in the other Like methods, a String Value produces LIKE, so wildcards in
                    ' it take effect, while any other type produces "=".
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If

                Next

                If lstWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                ' The WHERE is complete at this point, so the ORDER BY is appended last, with
                ' (SELECT NULL) when strOrderBy is empty.
                strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cnConnection As New SqlConnection(g_strConnectionString)

                    cnConnection.Open()

                    Using cmSelect As New SqlCommand(strSelect, cnConnection)

                        cmSelect.CommandTimeout = 60

                        cmSelect.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlDataAdapter(cmSelect)

                            ' The rows arrive in the requested order, but that order only carries
                            ' over into the DataTable if it was empty before the call.
                            daAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")

                        End Using

                    End Using

                    cnConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                [to].Exception(ex)
                ' The abort is rethrown as is after being logged; every other exception is wrapped
                ' with the Fill prefix.
                Throw

            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

End Class
