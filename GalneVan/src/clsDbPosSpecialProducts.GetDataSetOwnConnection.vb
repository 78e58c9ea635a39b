' Reads rows of the PosSpecialProducts table through SqlClient and returns them as the typed
' classes clsDtPosSpecialProducts, clsDsPosSpecialProducts and clsDrPosSpecialProducts. Each
' method builds a SELECT of the same four columns. It may add a WHERE clause from a Guid key or
' from caller-supplied SqlParameter objects, and an ORDER BY from caller text, then fills the
' result through a SqlDataAdapter with a 60-second command timeout. Every method except GetDataRow
' opens and closes its own connection from g_strConnectionString, so calls share no connection
' state. Each call runs inside a modPerformance.TraceObject that is handed any exception before it
' propagates; thread aborts are rethrown unchanged and all other failures are wrapped in an
' ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosSpecialProducts
#Region "PosSpecialProducts: GetDataTableSort"

    ' Gets a datatable
    ' Returns a datatable of PosSpecialProducts data
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                ByVal guidSpecialProductID As System.Guid) As clsDtPosSpecialProducts
        ' The TraceObject spans the whole call, including the Return, and is disposed when the
        ' method leaves by either the normal or the exception path; both catch blocks pass it the
        ' exception before rethrowing.
        Using trCall As New modPerformance.TraceObject
            ' Stays Nothing only when an exception occurs, and then the method throws instead of
            ' returning, so a normal return always carries a table, possibly with zero rows.
            Dim dt As clsDtPosSpecialProducts = Nothing
            Try
                ' The key goes in as a parameter, but strOrderBy is pasted into the SQL text. When
                ' strOrderBy is Nothing or empty, "(SELECT NULL)" completes the ORDER BY clause
                ' without imposing any order, so rows come back in whatever order the server
                ' chooses.
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                    "FROM [PosSpecialProducts] " & _
                    "WHERE [SpecialProductID] = @SpecialProductID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' Disposal at the end of this Using closes the connection even when Open, the
                ' command or Fill throws, so the explicit Close further down only runs on the
                ' success path.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        ' The timeout is in seconds; a query running longer raises a SqlException,
                        ' which the general handler below wraps.
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the uniqueidentifier SQL type from the Guid, so the
                        ' comparison with [SpecialProductID] needs no conversion in the query.
                        scCommand.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dt = New clsDtPosSpecialProducts
                            ' Filling the typed DataTable directly, with no table name, loads the
                            ' rows into dt's own schema; no match leaves dt empty rather than
                            ' Nothing.
                            sdaAdapter.Fill(dt)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trCall.Exception(ex)
                Throw
            Catch ex As Exception
                trCall.Exception(ex)
                ' Any other failure, including a SQL error caused by a malformed strOrderBy, is
                ' rethrown as an ApplicationException that keeps the original as InnerException,
                ' so its stack and SQL details survive.
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            Return dt
        End Using
    End Function

#End Region
#Region "PosSpecialProducts: GetDataSet"

    ' Gets a dataset
    ' Returns a dataset of PosSpecialProducts data
    Friend Shared Function GetDataSet() As clsDsPosSpecialProducts
        Using trCall As New modPerformance.TraceObject
            Dim ds As clsDsPosSpecialProducts = Nothing
            Try
                ' There is no WHERE or ORDER BY, so every row of the table is loaded in
                ' server-chosen order, and the cost grows with the table.
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                    "FROM [PosSpecialProducts]"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsPosSpecialProducts
                            ' The name "PosSpecialProducts" maps the adapter's result onto the
                            ' dataset table of that name; if the typed dataset had no such table,
                            ' Fill would add one with columns inferred from the query.
                            sdaAdapter.Fill(ds, "PosSpecialProducts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trCall.Exception(ex)
                Throw
            Catch ex As Exception
                trCall.Exception(ex)
                ' The original exception stays available as InnerException; the message adds the
                ' table name for logs.
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function
#End Region
#Region "PosSpecialProducts: GetDataSetSort"

    ' Gets a dataset
    ' Returns a dataset of PosSpecialProducts data
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPosSpecialProducts
        Using trCall As New modPerformance.TraceObject
            Dim ds As clsDsPosSpecialProducts = Nothing
            Try
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                    "FROM [PosSpecialProducts] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsPosSpecialProducts
                            ' All rows of the table are loaded, only their order differs from
                            ' GetDataSet().
                            sdaAdapter.Fill(ds, "PosSpecialProducts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trCall.Exception(ex)
                Throw
            Catch ex As Exception
                trCall.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function
#End Region
#Region "PosSpecialProducts: GetDataSet(SqlParameter())"

    ' Gets a dataset
    ' Returns a dataset of PosSpecialProducts data
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts
        Using trCall As New modPerformance.TraceObject
            Dim ds As clsDsPosSpecialProducts = Nothing
            Try
                ' Holds one condition per parameter; the conditions are joined afterwards so that
                ' the WHERE keyword is added only when at least one parameter was supplied.
                Dim aclsParts As New System.Collections.Generic.List(Of String)
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                    "FROM [PosSpecialProducts]"
                ' Each parameter name doubles as the column name: "@SpecialProductQuantity"
                ' becomes "[SpecialProductQuantity] = @SpecialProductQuantity". A call with no
                ' parameters skips the loop and loads the whole table.
                For Each sp As SqlParameter In aspParams
                    ' This check runs before any database work; the ApplicationException it throws
                    ' is caught by the general handler below and wrapped a second time.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Trim strips "@" from both ends of the name for the bracketed column part,
                    ' while the placeholder on the right keeps it so it matches the parameter
                    ' added to the command.
                    aclsParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                If aclsParts.Count > 0 Then
                    ' For example, parameters @SpecialProductSpecialID and
                    ' @SpecialProductProductCode yield "WHERE [SpecialProductSpecialID] =
                    ' @SpecialProductSpecialID AND [SpecialProductProductCode] =
                    ' @SpecialProductProductCode", so a row must satisfy every condition.
                    strSql = strSql & " WHERE " & Join(aclsParts.ToArray(), " AND ")
                End If
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The caller's parameter objects supply the values, so their names must
                        ' match the placeholders written into strSql. A parameter whose Value is
                        ' DBNull.Value compares with "=" and, under SQL Server's default null
                        ' handling, matches no row.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsPosSpecialProducts
                            ' Rows matching all conditions land in the dataset's
                            ' PosSpecialProducts table; no match leaves that table empty.
                            sdaAdapter.Fill(ds, "PosSpecialProducts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trCall.Exception(ex)
                Throw
            Catch ex As Exception
                trCall.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function
#End Region
#Region "PosSpecialProducts: GetDataSetSort(String, SqlParameter())"

    ' Gets a dataset
    ' Returns a dataset of PosSpecialProducts data
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts
        Using trCall As New modPerformance.TraceObject
            Dim ds As clsDsPosSpecialProducts = Nothing
            Try
                ' Builds the same AND-joined equality filter as GetDataSet(SqlParameter()), then
                ' appends the sort clause.
                Dim aclsParts As New System.Collections.Generic.List(Of String)
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                    "FROM [PosSpecialProducts]"
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' For example, "@SpecialProductSpecialID" becomes "[SpecialProductSpecialID] =
                    ' @SpecialProductSpecialID".
                    aclsParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                If aclsParts.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(aclsParts.ToArray(), " AND ")
                End If
                ' ORDER BY has to come after WHERE. strOrderBy goes into the SQL text unchanged,
                ' so it must be valid sort syntax such as '[SpecialProductQuantity] DESC'.
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Parameters are attached only after the SQL text is final; the ORDER BY
                        ' text carries no placeholders, so these cover every placeholder in the
                        ' statement.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsPosSpecialProducts
                            sdaAdapter.Fill(ds, "PosSpecialProducts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trCall.Exception(ex)
                Throw
            Catch ex As Exception
                trCall.Exception(ex)
                ' The original exception is kept as InnerException; the "@" check failure above
                ' also ends up wrapped here.
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function
#End Region
#Region "PosSpecialProducts: GetDataSetLike(SqlParameter())"

    ' Gets a dataset
    ' Returns a dataset of PosSpecialProducts data
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts
        Using trCall As New modPerformance.TraceObject
            Dim ds As clsDsPosSpecialProducts = Nothing
            Try
                Dim aclsParts As New System.Collections.Generic.List(Of String)
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                    "FROM [PosSpecialProducts]"
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' The choice depends on the runtime type of each Value. A String gives a LIKE
                    ' test, so the caller may embed % and _ wildcards. Numbers, Guids,
                    ' DBNull.Value and Nothing fall through to "=". For example,
                    ' @SpecialProductProductCode = "AB%" with @SpecialProductQuantity = 2 yields
                    ' "[SpecialProductProductCode] LIKE @SpecialProductProductCode AND
                    ' [SpecialProductQuantity] = @SpecialProductQuantity".
                    If TypeOf sp.Value Is String Then
                        ' A string with no % or _ makes LIKE match only that text, as far as the
                        ' column's collation treats it as equal.
                        aclsParts.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        aclsParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                If aclsParts.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(aclsParts.ToArray(), " AND ")
                End If
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Values travel as parameters, so wildcard characters are interpreted by
                        ' LIKE but the text itself never becomes part of the SQL statement.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsPosSpecialProducts
                            sdaAdapter.Fill(ds, "PosSpecialProducts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trCall.Exception(ex)
                Throw
            Catch ex As Exception
                trCall.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function
#End Region
#Region "PosSpecialProducts: GetDataSetLikeSort(String, SqlParameter())"

    ' Gets a dataset
    ' Returns a dataset of PosSpecialProducts data
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts
        Using trCall As New modPerformance.TraceObject
            Dim ds As clsDsPosSpecialProducts = Nothing
            Try
                ' Applies the same LIKE-or-equals filter as GetDataSetLike, followed by an ORDER
                ' BY built the way GetDataSetSort builds it.
                Dim aclsParts As New System.Collections.Generic.List(Of String)
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                    "FROM [PosSpecialProducts]"
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' String values select LIKE; any other value type, including DBNull.Value,
                    ' selects "=".
                    If TypeOf sp.Value Is String Then
                        aclsParts.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        aclsParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                If aclsParts.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(aclsParts.ToArray(), " AND ")
                End If
                ' ORDER BY has to follow the WHERE clause; with an empty strOrderBy it becomes
                ' "ORDER BY (SELECT NULL)", which leaves the row order to the server.
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The parameter names must match the placeholders generated in the loop
                        ' above, since the names were used to write them.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsPosSpecialProducts
                            sdaAdapter.Fill(ds, "PosSpecialProducts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trCall.Exception(ex)
                Throw
            Catch ex As Exception
                trCall.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function
#End Region
#Region "PosSpecialProducts: GetDataSet(Guid)"

    ' Gets a dataset
    ' Returns a dataset of PosSpecialProducts data
    Friend Shared Function GetDataSet(ByVal guidSpecialProductID As System.Guid) As clsDsPosSpecialProducts
        Using trCall As New modPerformance.TraceObject
            Dim ds As clsDsPosSpecialProducts = Nothing
            Try
                ' Filters on [SpecialProductID] alone; when no row carries the given id, the
                ' dataset's table is left empty and the method still returns the dataset, not
                ' Nothing.
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                    "FROM [PosSpecialProducts] WHERE [SpecialProductID] = @SpecialProductID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The Guid is sent as a typed parameter, so the value never appears in the
                        ' SQL text.
                        scCommand.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsPosSpecialProducts
                            sdaAdapter.Fill(ds, "PosSpecialProducts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trCall.Exception(ex)
                Throw
            Catch ex As Exception
                trCall.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function
#End Region
#Region "PosSpecialProducts: GetDataSetSort(String, Guid)"

    ' Gets a dataset
    ' Returns a dataset of PosSpecialProducts data
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidSpecialProductID As System.Guid) As clsDsPosSpecialProducts
        Using trCall As New modPerformance.TraceObject
            Dim ds As clsDsPosSpecialProducts = Nothing
            Try
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                    "FROM [PosSpecialProducts] WHERE [SpecialProductID] = @SpecialProductID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The parameter is added after the command is built from the complete
                        ' text, so the single placeholder @SpecialProductID is satisfied.
                        scCommand.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsPosSpecialProducts
                            sdaAdapter.Fill(ds, "PosSpecialProducts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trCall.Exception(ex)
                Throw
            Catch ex As Exception
                trCall.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function
#End Region
#Region "PosSpecialProducts: GetRecord(Guid)"

    ' Gets a record
    ' Return a dataset containing a single PosSpecialProducts record
    Friend Shared Function GetRecord(ByVal guidSpecialProductID As System.Guid) As clsDsPosSpecialProducts
        Using trCall As New modPerformance.TraceObject
            Dim ds As clsDsPosSpecialProducts = Nothing
            Try
                ' The query has no TOP or other row limit, so the dataset holds every row whose
                ' SpecialProductID equals the argument, possibly none.
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                    "FROM [PosSpecialProducts] WHERE [SpecialProductID] = @SpecialProductID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsPosSpecialProducts
                            sdaAdapter.Fill(ds, "PosSpecialProducts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trCall.Exception(ex)
                Throw
            Catch ex As Exception
                trCall.Exception(ex)
                ' The message prefix names GetRecord, which lets log readers tell this path from
                ' GetDataSet(Guid), whose query is identical.
                Throw New ApplicationException("clsDbPosSpecialProducts.GetRecord: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function
#End Region
#Region "PosSpecialProducts: GetRecord(SqlParameter())"
    ' Gets a record
    ' Return a dataset containing a single PosSpecialProducts record
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts
        Using trCall As New modPerformance.TraceObject
            Dim ds As clsDsPosSpecialProducts = Nothing
            Try
                ' Builds the equality filter exactly as GetDataSet(SqlParameter()) does. With no
                ' parameters the whole table is loaded, and with several parameters every row
                ' matching all of them is returned.
                Dim aclsParts As New System.Collections.Generic.List(Of String)
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                    "FROM [PosSpecialProducts]"
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' The column name comes from the parameter name, so a name that is not a real
                    ' column makes the query fail at the server and surface through the wrapped
                    ' exception below.
                    aclsParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                If aclsParts.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(aclsParts.ToArray(), " AND ")
                End If
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The values reach the server only through these parameters; the SQL text
                        ' holds just their names.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsPosSpecialProducts
                            sdaAdapter.Fill(ds, "PosSpecialProducts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trCall.Exception(ex)
                Throw
            Catch ex As Exception
                trCall.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetRecord: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function
#End Region
#Region "PosSpecialProducts: GetRecordLike(SqlParameter())"
    ' Gets a record
    ' Return a dataset containing a single PosSpecialProducts record
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts
        Using trCall As New modPerformance.TraceObject
            Dim ds As clsDsPosSpecialProducts = Nothing
            Try
                ' Collects one condition per parameter, LIKE for string values and "=" otherwise,
                ' joined with AND below.
                Dim aclsParts As New System.Collections.Generic.List(Of String)
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                    "FROM [PosSpecialProducts]"
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' As in GetDataSetLike, a String value selects LIKE. A pattern such as "%"
                    ' therefore matches every row whose column is not NULL, because LIKE never
                    ' matches NULL.
                    If TypeOf sp.Value Is String Then
                        aclsParts.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        aclsParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                ' An empty ParamArray leaves the statement without WHERE, so every row of the
                ' table is returned.
                If aclsParts.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(aclsParts.ToArray(), " AND ")
                End If
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsPosSpecialProducts
                            sdaAdapter.Fill(ds, "PosSpecialProducts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trCall.Exception(ex)
                Throw
            Catch ex As Exception
                trCall.Exception(ex)
                ' The failure is traced first, then wrapped with the original kept as
                ' InnerException.
                Throw New ApplicationException("clsDbPosSpecialProducts.GetRecord: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function
#End Region
#Region "PosSpecialProducts: GetDataRow(SqlConnection)"

    ' Gets a record
    ' Return a PosSpecialProductsRow containing a single PosSpecialProducts record
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPosSpecialProducts
        Using trCall As New modPerformance.TraceObject
            Dim dr As clsDrPosSpecialProducts = Nothing
            Try
                ' No WHERE or ORDER BY is used, so the whole table is read and the row that ends
                ' up first depends on the server.
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                    "FROM [PosSpecialProducts]"
                ' The caller's connection is used without opening or closing it here.
                ' SqlDataAdapter.Fill opens a closed connection for the fill and closes it again,
                ' and it leaves an already open connection open, so the caller keeps control of
                ' the connection's state.
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtPosSpecialProducts
                            sdaAdapter.Fill(dt)
                            ' An empty table leaves dr as Nothing, so callers must test for
                            ' Nothing before reading fields.
                            If dt.Rows.Count > 0 Then
                                ' Only the first row is kept; all other rows read by Fill are
                                ' dropped.
                                dr = dt.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trCall.Exception(ex)
                Throw
            Catch ex As Exception
                trCall.Exception(ex)
                ' Errors from the caller's connection, such as a failed open inside Fill, are
                ' wrapped here with the original as InnerException.
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataRow: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            Return dr
        End Using
    End Function

#End Region

End Class
