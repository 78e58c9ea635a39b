' Builds and runs SELECT queries against the xDBSynch table over a caller-supplied SqlConnection.
' The rows come back as a clsDtxDBSynch table, a clsDsxDBSynch DataSet or a single clsDrxDBSynch
' row. Filters come either from a Guid bound to @DBSynchID or from caller SqlParameters whose
' names become column names; the Like variants compare string values with LIKE and everything else
' with =. Every column name and sort term taken from a caller passes through CheckedColumn or
' CheckedOrderBy before it is concatenated into SQL text, so only the six known columns and
' ASC/DESC can appear. Each query method runs inside a TraceObject scope, logs any exception,
' rethrows ThreadAbortException unchanged and wraps anything else in an ApplicationException that
' keeps the original as InnerException.
Imports Valtatia.Logging

Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbxDBSynch

#Region "Data Retrieval"

    ''' <summary>
    ''' Retrieve record(s) from xDBSynch.
    ''' </summary>
    ''' <returns>Table of retrieved record(s).</returns>
    ''' <remarks>Retrieved table will have primary keys marked.</remarks>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDtxDBSynch
        ' Combines the LIKE/= filter of GetDataSetLike with the validated ORDER BY of the Sort
        ' variants, but returns the bare clsDtxDBSynch table instead of a DataSet. The Using
        ' disposes the TraceObject whether the method returns or throws.
        Using Trace = New TraceObject()
            Try
                ' One predicate per parameter is collected here and later joined with AND, so a
                ' row must satisfy every parameter to be returned.
                Dim lstWhere As New List(Of String)
                Dim strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"

                ' Each parameter's name doubles as its column name and its placeholder:
                ' '@DBSynchSiteName' yields the column DBSynchSiteName and the placeholder
                ' @DBSynchSiteName, so parameter values are never written into the SQL text.
                For Each spParam In aspParams
                    ' The name is used verbatim as the placeholder in the WHERE clause, so a name
                    ' without the leading '@' is rejected before any SQL is built.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A String value selects LIKE, leaving wildcards to the caller: Value "North%"
                    ' on @DBSynchSiteName produces [DBSynchSiteName] LIKE @DBSynchSiteName and
                    ' matches site names starting with North, while Guid or Boolean values fall to
                    ' the = branch.
                    If TypeOf spParam.Value Is String Then
                        ' Trim("@"c) strips every leading and trailing '@', and CheckedColumn
                        ' throws for any name outside the six columns, so an unknown name aborts
                        ' the query before it reaches the server.
                        lstWhere.Add("[" & CheckedColumn(spParam.ParameterName.Trim("@"c)) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & CheckedColumn(spParam.ParameterName.Trim("@"c)) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' With no parameters the WHERE clause is omitted and every row comes back; with
                ' @DBSynchIsClient and @DBSynchIsActive the text becomes WHERE [DBSynchIsClient] =
                ' @DBSynchIsClient AND [DBSynchIsActive] = @DBSynchIsActive.
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                ' CheckedOrderBy throws on an empty or malformed sort expression; because that
                ' happens inside the Try, the error is wrapped below exactly like a database
                ' error.
                strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmdGetDataTable = New SqlCommand(strSQL, scConnection)
                    ' CommandTimeout is in seconds; a query running longer than 60 raises a
                    ' SqlException, which the general handler wraps.
                    scmdGetDataTable.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached, so each placeholder
                    ' written into the WHERE clause binds to the value of the parameter that
                    ' produced it.
                    scmdGetDataTable.Parameters.AddRange(aspParams)
                    Using sdaGetDataTable = New SqlDataAdapter(scmdGetDataTable)
                        Dim dt As New clsDtxDBSynch()
                        ' Fill opens scConnection if it is closed and returns it to its prior
                        ' state afterwards, so callers may pass either an open or a closed
                        ' connection.
                        sdaGetDataTable.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch tae As ThreadAbortException
                ' ThreadAbortException has its own handler so it is logged and rethrown as is,
                ' rather than being wrapped by the general handler below.
                Trace.Exception(tae)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                ' The wrapper carries the original message and keeps ex as InnerException, so the
                ' underlying SqlException or validation error stays reachable by callers.
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve record(s) from xDBSynch.
    ''' </summary>
    ''' <param name="guidDBSynchID">Key value of record to retrieve.</param>
    ''' <returns>Table of retrieved record(s).</returns>
    ''' <remarks>Retrieved table will have primary keys marked.</remarks>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, guidDBSynchID As Guid) As clsDtxDBSynch
        ' Fetches the rows whose DBSynchID equals the given Guid; no caller text enters the SQL,
        ' so no column or sort checking is needed.
        Using Trace = New TraceObject()
            Try
                Dim strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch] WHERE [DBSynchID] = @DBSynchID"
                Using scmdGetDataTable = New SqlCommand(strSQL, scConnection)
                    scmdGetDataTable.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Guid and binds it to the single
                    ' @DBSynchID placeholder in the fixed query text.
                    scmdGetDataTable.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)
                    Using sdaGetDataTable = New SqlDataAdapter(scmdGetDataTable)
                        Dim dt As New clsDtxDBSynch()
                        sdaGetDataTable.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch tae As ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve record(s) from xDBSynch.
    ''' </summary>
    ''' <param name="guidDBSynchID">Key value of record to retrieve.</param>
    ''' <returns>Table of retrieved record(s).</returns>
    ''' <remarks>Retrieved table will have primary keys marked.</remarks>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, guidDBSynchID As Guid) As clsDtxDBSynch
        ' Same key lookup as GetDataTable with a validated ORDER BY appended after the WHERE
        ' clause, which SQL requires in that order.
        Using Trace = New TraceObject()
            Try
                Dim strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch] WHERE [DBSynchID] = @DBSynchID"
                ' An invalid strOrderBy throws here, before the command is created, and is wrapped
                ' by the general handler.
                strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmdGetDataTable = New SqlCommand(strSQL, scConnection)
                    scmdGetDataTable.CommandTimeout = 60
                    scmdGetDataTable.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)
                    Using sdaGetDataTable = New SqlDataAdapter(scmdGetDataTable)
                        Dim dt As New clsDtxDBSynch()
                        sdaGetDataTable.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch tae As ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve record(s) from xDBSynch.
    ''' </summary>
    ''' <returns>DataSet containing record(s).</returns>
    ''' <remarks>DataTable in DataSet will have primary keys marked.</remarks>
    Friend Shared Function GetDataSet(scConnection As SqlConnection) As clsDsxDBSynch
        ' Returns every row of xDBSynch in a new clsDsxDBSynch; the query has no ORDER BY, so row
        ' order is not defined by the query.
        Using Trace = New TraceObject()
            Try
                Dim strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"
                Using scmdGetDataSet = New SqlCommand(strSQL, scConnection)
                    scmdGetDataSet.CommandTimeout = 60
                    Using sdaGetDataSet = New SqlDataAdapter(scmdGetDataSet)
                        Dim ds As New clsDsxDBSynch()
                        ' Fill with a table name loads rows into the DataSet's DataTable named
                        ' xDBSynch, creating a table of that name if the DataSet has none.
                        sdaGetDataSet.Fill(ds, "xDBSynch")
                        Return ds
                    End Using
                End Using
            Catch tae As ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve record(s) from xDBSynch.
    ''' </summary>
    ''' <returns>DataSet containing record(s).</returns>
    ''' <remarks>DataTable in DataSet will have primary keys marked.</remarks>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection) As clsDsxDBSynch
        ' Unfiltered like the parameterless GetDataSet, but sorted by a validated expression.
        Using Trace = New TraceObject()
            Try
                ' For strOrderBy "dbsynchsitename desc" the text ends in ORDER BY
                ' [DBSynchSiteName] DESC, since CheckedOrderBy substitutes the canonical spelling.
                Dim strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch] ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmdGetDataSet = New SqlCommand(strSQL, scConnection)
                    scmdGetDataSet.CommandTimeout = 60
                    Using sdaGetDataSet = New SqlDataAdapter(scmdGetDataSet)
                        Dim ds As New clsDsxDBSynch()
                        sdaGetDataSet.Fill(ds, "xDBSynch")
                        Return ds
                    End Using
                End Using
            Catch tae As ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve record(s) from xDBSynch.
    ''' </summary>
    ''' <returns>DataSet containing record(s).</returns>
    ''' <remarks>DataTable in DataSet will have primary keys marked.</remarks>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsxDBSynch
        ' Exact-match variant: every parameter, string or not, becomes an = predicate, so % or _
        ' in a string value is compared literally rather than as a wildcard.
        Using Trace = New TraceObject()
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Names still pass through CheckedColumn, so only the six known columns can be
                    ' filtered.
                    lstWhere.Add("[" & CheckedColumn(spParam.ParameterName.Trim("@"c)) & "] = " & spParam.ParameterName)
                Next
                ' No parameters means no WHERE clause, so the whole table is returned.
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                Using scmdGetDataSet = New SqlCommand(strSQL, scConnection)
                    scmdGetDataSet.CommandTimeout = 60
                    scmdGetDataSet.Parameters.AddRange(aspParams)
                    Using sdaGetDataSet = New SqlDataAdapter(scmdGetDataSet)
                        Dim ds As New clsDsxDBSynch()
                        sdaGetDataSet.Fill(ds, "xDBSynch")
                        Return ds
                    End Using
                End Using
            Catch tae As ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve record(s) from xDBSynch.
    ''' </summary>
    ''' <returns>DataSet containing record(s).</returns>
    ''' <remarks>DataTable in DataSet will have primary keys marked.</remarks>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsxDBSynch
        ' Exact-match filter from the parameters followed by a validated ORDER BY; the WHERE must
        ' be appended before ORDER BY for the statement to be valid SQL.
        Using Trace = New TraceObject()
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' As in GetDataSet, string values use = here, not LIKE.
                    lstWhere.Add("[" & CheckedColumn(spParam.ParameterName.Trim("@"c)) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmdGetDataSet = New SqlCommand(strSQL, scConnection)
                    scmdGetDataSet.CommandTimeout = 60
                    scmdGetDataSet.Parameters.AddRange(aspParams)
                    Using sdaGetDataSet = New SqlDataAdapter(scmdGetDataSet)
                        Dim ds As New clsDsxDBSynch()
                        sdaGetDataSet.Fill(ds, "xDBSynch")
                        Return ds
                    End Using
                End Using
            Catch tae As ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve record(s) from xDBSynch.
    ''' </summary>
    ''' <returns>DataSet containing record(s).</returns>
    ''' <remarks>DataTable in DataSet will have primary keys marked.</remarks>
    Friend Shared Function GetDataSetLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsxDBSynch
        ' Same LIKE/= choice as GetDataTableLikeSort without sorting, returning the rows in a
        ' clsDsxDBSynch.
        Using Trace = New TraceObject()
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        ' String values produce LIKE predicates, so a value with no wildcard
                        ' behaves like an exact match.
                        lstWhere.Add("[" & CheckedColumn(spParam.ParameterName.Trim("@"c)) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & CheckedColumn(spParam.ParameterName.Trim("@"c)) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")

                Using scmdGetDataSet = New SqlCommand(strSQL, scConnection)
                    scmdGetDataSet.CommandTimeout = 60
                    scmdGetDataSet.Parameters.AddRange(aspParams)
                    Using sdaGetDataSet = New SqlDataAdapter(scmdGetDataSet)
                        Dim ds As New clsDsxDBSynch()
                        sdaGetDataSet.Fill(ds, "xDBSynch")
                        Return ds
                    End Using
                End Using
            Catch tae As ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve record(s) from xDBSynch.
    ''' </summary>
    ''' <returns>DataSet containing record(s).</returns>
    ''' <remarks>DataTable in DataSet will have primary keys marked.</remarks>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsxDBSynch
        ' LIKE/= filter plus validated sort; the result goes into the DataSet's xDBSynch table.
        Using Trace = New TraceObject()
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        ' Each parameter's value type, not its column, decides between LIKE and =.
                        lstWhere.Add("[" & CheckedColumn(spParam.ParameterName.Trim("@"c)) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & CheckedColumn(spParam.ParameterName.Trim("@"c)) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmdGetDataSet = New SqlCommand(strSQL, scConnection)
                    scmdGetDataSet.CommandTimeout = 60
                    scmdGetDataSet.Parameters.AddRange(aspParams)
                    Using sdaGetDataSet = New SqlDataAdapter(scmdGetDataSet)
                        Dim ds As New clsDsxDBSynch()
                        sdaGetDataSet.Fill(ds, "xDBSynch")
                        Return ds
                    End Using
                End Using
            Catch tae As ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve record(s) from xDBSynch.
    ''' </summary>
    ''' <param name="guidDBSynchID">Key value of record to retrieve.</param>
    ''' <returns>DataSet containing record(s).</returns>
    ''' <remarks>DataTable in DataSet will have primary keys marked.</remarks>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, guidDBSynchID As Guid) As clsDsxDBSynch
        ' Key lookup returning a DataSet; same query text and binding as
        ' GetDataTable(scConnection, guidDBSynchID).
        Using Trace = New TraceObject()
            Try
                Dim strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch] WHERE [DBSynchID] = @DBSynchID"
                Using scmdGetDataSet = New SqlCommand(strSQL, scConnection)
                    scmdGetDataSet.CommandTimeout = 60
                    ' The Guid is bound as a parameter, so the fixed SQL text never changes
                    ' between calls.
                    scmdGetDataSet.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)
                    Using sdaGetDataSet = New SqlDataAdapter(scmdGetDataSet)
                        Dim ds As New clsDsxDBSynch()
                        sdaGetDataSet.Fill(ds, "xDBSynch")
                        Return ds
                    End Using
                End Using
            Catch tae As ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve record(s) from xDBSynch.
    ''' </summary>
    ''' <param name="guidDBSynchID">Key value of record to retrieve.</param>
    ''' <returns>DataSet containing record(s).</returns>
    ''' <remarks>DataTable in DataSet will have primary keys marked.</remarks>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, guidDBSynchID As Guid) As clsDsxDBSynch
        ' Key lookup with a validated ORDER BY appended, returning a DataSet.
        Using Trace = New TraceObject()
            Try
                Dim strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch] WHERE [DBSynchID] = @DBSynchID"
                ' Any exception from CheckedOrderBy occurs inside the Try and is wrapped with the
                ' GetDataSet message.
                strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmdGetDataSet = New SqlCommand(strSQL, scConnection)
                    scmdGetDataSet.CommandTimeout = 60
                    scmdGetDataSet.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)
                    Using sdaGetDataSet = New SqlDataAdapter(scmdGetDataSet)
                        Dim ds As New clsDsxDBSynch()
                        sdaGetDataSet.Fill(ds, "xDBSynch")
                        Return ds
                    End Using
                End Using
            Catch tae As ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve record from xDBSynch.
    ''' </summary>
    ''' <param name="guidDBSynchID">Key value of record to retrieve.</param>
    ''' <returns>DataSet containing one record.</returns>
    ''' <remarks>DataTable in DataSet will have primary keys marked.</remarks>
    Friend Shared Function GetRecord(scConnection As SqlConnection, guidDBSynchID As Guid) As clsDsxDBSynch
        ' Runs the same keyed query as GetDataSet(scConnection, guidDBSynchID); the only limit on
        ' the result is the WHERE on DBSynchID.
        Using Trace = New TraceObject()
            Try
                Dim strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch] WHERE [DBSynchID] = @DBSynchID"
                Using scmdGetRecord = New SqlCommand(strSQL, scConnection)
                    scmdGetRecord.CommandTimeout = 60
                    scmdGetRecord.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)
                    Using sdaGetRecord = New SqlDataAdapter(scmdGetRecord)
                        Dim ds As New clsDsxDBSynch()
                        sdaGetRecord.Fill(ds, "xDBSynch")
                        ' A key with no match yields an empty xDBSynch table, not Nothing and not
                        ' an exception.
                        Return ds
                    End Using
                End Using
            Catch tae As ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetRecord: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve record from xDBSynch.
    ''' </summary>
    ''' <returns>DataSet containing one record.</returns>
    ''' <remarks>DataTable in DataSet will have primary keys marked.</remarks>
    Friend Shared Function GetRecord(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsxDBSynch
        ' Exact-match filter built like GetDataSet with parameters; called with no parameters it
        ' returns the whole table.
        Using Trace = New TraceObject()
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Every parameter here uses =, whatever its value type.
                    lstWhere.Add("[" & CheckedColumn(spParam.ParameterName.Trim("@"c)) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                Using scmdGetRecord = New SqlCommand(strSQL, scConnection)
                    scmdGetRecord.CommandTimeout = 60
                    scmdGetRecord.Parameters.AddRange(aspParams)
                    Using sdaGetRecord = New SqlDataAdapter(scmdGetRecord)
                        Dim ds As New clsDsxDBSynch()
                        sdaGetRecord.Fill(ds, "xDBSynch")
                        Return ds
                    End Using
                End Using
            Catch tae As ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetRecord: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve record from xDBSynch.
    ''' </summary>
    ''' <returns>DataSet containing one record.</returns>
    ''' <remarks>DataTable in DataSet will have primary keys marked.</remarks>
    Friend Shared Function GetRecordLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsxDBSynch
        ' LIKE/= filter built the same way as GetDataSetLike, wrapping errors with the GetRecord
        ' message.
        Using Trace = New TraceObject()
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        ' String values become LIKE predicates; other types stay exact matches.
                        lstWhere.Add("[" & CheckedColumn(spParam.ParameterName.Trim("@"c)) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & CheckedColumn(spParam.ParameterName.Trim("@"c)) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                Using scmdGetRecord = New SqlCommand(strSQL, scConnection)
                    scmdGetRecord.CommandTimeout = 60
                    scmdGetRecord.Parameters.AddRange(aspParams)
                    Using sdaGetRecord = New SqlDataAdapter(scmdGetRecord)
                        Dim ds As New clsDsxDBSynch()
                        ' All matching rows are loaded; nothing here enforces a single row.
                        sdaGetRecord.Fill(ds, "xDBSynch")
                        Return ds
                    End Using
                End Using
            Catch tae As ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetRecord: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get a DataRow from xDBSynch using the incumbent Transaction.
    ''' </summary>
    ''' <returns>DataRow with thread transaction's snapshot data.</returns>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDrxDBSynch
        ' Reads xDBSynch through the caller's transaction and returns the first row Fill produced,
        ' or Nothing when the table is empty. The query has no WHERE or ORDER BY, so the server
        ' decides which row comes first.
        Using Trace = New TraceObject()
            Dim drGetDataRow As clsDrxDBSynch = Nothing
            Try
                Dim strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"
                ' Passing stTransaction is needed when scConnection has a pending local
                ' transaction, because SqlCommand refuses to execute on such a connection without
                ' it.
                Using scmdGetDataRow = New SqlCommand(strSQL, scConnection, stTransaction)
                    scmdGetDataRow.CommandTimeout = 60
                    Using sdaGetDataRow = New SqlDataAdapter(scmdGetDataRow)
                        Using dt = New clsDtxDBSynch()
                            sdaGetDataRow.Fill(dt)
                            ' DirectCast assumes the typed table yields clsDrxDBSynch rows; an
                            ' InvalidCastException would be caught and wrapped by the general
                            ' handler.
                            If dt.Rows.Count > 0 Then drGetDataRow = DirectCast(dt.Rows(0), clsDrxDBSynch)
                        End Using
                    End Using
                End Using
            Catch tae As ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataRow: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
            ' drGetDataRow starts as Nothing and is only set when a row exists, so an empty table
            ' returns Nothing instead of throwing.
            Return drGetDataRow
        End Using
    End Function

    ''' <summary>
    ''' Maps a caller-supplied name to its canonical column spelling by case-insensitive ordinal
    ''' comparison: "dbsynchurl" returns "DBSynchURL". The returned string, not the input, goes into
    ''' the SQL, so only these six identifiers can appear inside the brackets.
    ''' </summary>
    Private Shared Function CheckedColumn(strName As String) As String
        Dim astrColumns = {"DBSynchID", "DBSynchSiteName", "DBSynchURL", "DBSynchIsClient", "DBSynchIsActive", "DBSynchPassword"}
        For Each strColumn In astrColumns
            If String.Equals(strColumn, strName, StringComparison.OrdinalIgnoreCase) Then Return strColumn
        Next
        ' Any name outside the list, including an empty or Nothing one, throws, which stops the
        ' calling query before its SQL is complete.
        Throw New ApplicationException("Unknown column name: " & strName)
    End Function

    ''' <summary>
    ''' Validates a comma-separated sort list term by term and rebuilds it from checked pieces:
    ''' "dbsynchsitename desc, [DBSynchID]" splits into two terms and yields "[DBSynchSiteName]
    ''' DESC, [DBSynchID]".
    ''' </summary>
    Private Shared Function CheckedOrderBy(strOrderBy As String) As String
        Dim lstTerms As New List(Of String)
        ' An empty string or a trailing comma yields an empty term with zero parts, which is
        ' rejected below; a strOrderBy of Nothing raises NullReferenceException from Split.
        For Each strTerm In strOrderBy.Split(","c)
            ' Spaces and tabs separate column from direction; RemoveEmptyEntries lets repeated
            ' whitespace through, so "DBSynchURL   ASC" still gives two parts.
            Dim astrParts = strTerm.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            ' A term with no parts, or more than two such as "DBSynchURL ASC X", rejects the whole
            ' expression.
            If astrParts.Length < 1 OrElse astrParts.Length > 2 Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
            ' Surrounding brackets are stripped before lookup and fresh ones are added around the
            ' canonical name, so "[dbsynchid]" and "DBSynchID" both become "[DBSynchID]".
            Dim strChecked = "[" & CheckedColumn(astrParts(0).Trim("["c, "]"c)) & "]"
            If astrParts.Length = 2 Then
                ' Only ASC or DESC, in any case, is accepted and emitted upper-cased; a term
                ' without a direction uses SQL Server's default ascending order.
                If String.Equals(astrParts(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrParts(1), "DESC", StringComparison.OrdinalIgnoreCase) Then
                    strChecked &= " " & astrParts(1).ToUpperInvariant()
                Else
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If
            End If
            lstTerms.Add(strChecked)
        Next
        ' Terms are rejoined with ", " in their original order, so sort priority follows the
        ' caller's list.
        Return Join(lstTerms.ToArray(), ", ")
    End Function

#End Region

End Class
