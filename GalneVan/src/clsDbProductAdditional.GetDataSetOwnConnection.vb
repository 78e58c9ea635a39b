' Reads rows of the ProductAdditional table with ADO.NET. Each method opens its own SqlConnection
' from g_strConnectionString and runs one SELECT of the same eleven columns with a 60-second
' timeout. It fills either a clsDtProductAdditional table or the "ProductAdditional" table of a
' clsDsProductAdditional dataset. Filter overloads turn each SqlParameter's name into a column
' predicate and then bind those same parameter objects to the command, so one name serves as both
' column and placeholder. LIKE overloads switch string-valued parameters to LIKE, and sort
' overloads append the caller's ORDER BY text. Every call runs inside a TraceObject that receives
' any exception before it is rethrown or wrapped in an ApplicationException.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbProductAdditional

    ''' <summary>
    ''' Use this function to retrieve the data into a datatable filtered using predicates and sorted by the specified field(s).
    ''' </summary>
    ''' <param name="strOrderBy">Field(s) to sort by.</param>
    ''' <returns>A clsDtProductAdditional datatable with the data from table "ProductAdditional".</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtProductAdditional

        ' The TraceObject lives for the whole call, including the Return. Both Catch blocks pass
        ' the exception to tpr.Exception before it leaves the method.
        Using tpr As New TraceObject

            ' dt is assigned only inside the Try, but every Catch ends in a Throw. So the Return
            ' below is reached only after Fill has succeeded, and dt is never Nothing there.
            Dim dt As clsDtProductAdditional

            Try

                ' Collects one predicate per parameter; they are joined into a single WHERE clause
                ' only if at least one exists.
                Dim asPredicates As New List(Of String)
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                ' With no arguments the ParamArray is an empty array, so the loop adds nothing and
                ' the query returns every row. Each parameter must be named after a
                ' ProductAdditional column, because its name becomes both the column reference and
                ' the placeholder.
                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        ' The check runs before any SQL is sent. It is thrown inside the Try, so
                        ' the caller receives it wrapped again by the generic Catch below, with
                        ' the table message prefix and this exception as InnerException.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, so "@ProductCode" yields
                    ' "[ProductCode] = @ProductCode". The brackets let a column whose name is a
                    ' reserved word still parse.
                    asPredicates.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                Next
                ' The WHERE clause has to precede ORDER BY, so it is appended first. After it, an
                ' empty or Nothing strOrderBy becomes ORDER BY (SELECT NULL), which is valid
                ' syntax but leaves the row order to the server.
                If asPredicates.Count > 0 Then
                    ' Predicates are joined with AND, so a row must satisfy all of them. For
                    ' example, @ProductCode and @VehicleID give "WHERE [ProductCode] =
                    ' @ProductCode AND [VehicleID] = @VehicleID".
                    strSql += " WHERE " & Join(asPredicates.ToArray, " AND ")
                End If
                ' strOrderBy is appended exactly as given, e.g. "[ProductCode], [ProductCreated]
                ' DESC".
                strSql += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Each call opens its own connection, and the Using disposes it even when Fill
                ' throws, so no connection outlives the call and callers pass none in.
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        ' The 60 seconds applies to this one SELECT. A query that runs longer
                        ' raises a SqlException, which the generic Catch wraps.
                        cmd.CommandTimeout = 60
                        ' AddRange binds the same objects whose names built the predicates, so
                        ' every placeholder has a value. A SqlParameter can belong to only one
                        ' parameter collection, and these stay attached to this command, so
                        ' callers should build new parameter objects for each call.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtProductAdditional
                            ' Because cn is already open, Fill uses it as is. It adds one row to
                            ' dt per result row and leaves dt empty, not Nothing, when nothing
                            ' matches.
                            da.Fill(dt)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As ThreadAbortException
                ' ThreadAbortException is rethrown unchanged with Throw. The runtime raises it
                ' again at the end of a catch anyway, so wrapping it would only change its type.
                tpr.Exception(ex)
                Throw
            Catch ex As Exception
                tpr.Exception(ex)
                ' Every other failure ends up here: the missing '@' check, an unknown column in a
                ' parameter name or strOrderBy, a timeout or a connection error. Each reaches the
                ' caller as an ApplicationException whose InnerException is the original.
                Throw New ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Use this function to retrieve the data into a datatable filtered using LIKE predicates.
    ''' </summary>
    ''' <returns>A clsDtProductAdditional datatable with the data from table "ProductAdditional".</returns>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtProductAdditional

        ' Follows the same sequence as GetDataTableSort but appends no ORDER BY, so row order is
        ' whatever the server returns.
        Using tpr As New TraceObject

            Dim dt As clsDtProductAdditional

            ' Everything from predicate building to Fill sits inside the Try, so errors found
            ' while building the SQL are wrapped the same way as database errors.
            Try

                Dim asPredicates As New List(Of String)
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                ' With no parameters this returns the whole table, exactly like an unfiltered
                ' query.
                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value. A String such as "AB%" for
                    ' @ProductCode gives "[ProductCode] LIKE @ProductCode", which matches codes
                    ' starting with AB. Wildcards come only from the value itself, so a string
                    ' without % or _ behaves like an equality test.
                    If TypeOf param.Value Is String Then
                        asPredicates.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & param.ParameterName)
                    Else
                        ' Guids, numbers, dates, Nothing and DBNull are not String, so they get
                        ' "=". A DBNull value compared with "=" matches no rows under SQL Server's
                        ' default null handling.
                        asPredicates.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                    End If
                Next
                If asPredicates.Count > 0 Then
                    strSql += " WHERE " & Join(asPredicates.ToArray, " AND ")
                End If

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        ' Values travel as typed parameters; the SQL text contains only bracketed
                        ' column names and placeholders.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtProductAdditional
                            ' A fresh table is created for every call, so results from earlier
                            ' calls are never mixed in.
                            da.Fill(dt)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As ThreadAbortException
                tpr.Exception(ex)
                ' Rethrown as is, for the same reason as in the other methods; the trace object
                ' has already seen it.
                Throw
            Catch ex As Exception
                tpr.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Use this function to retrieve the data into a datatable filtered using LIKE predicates and sorted by the specified field(s).
    ''' </summary>
    ''' <param name="strOrderBy">Field(s) to sort by.</param>
    ''' <returns>A clsDtProductAdditional datatable with the data from table "ProductAdditional".</returns>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtProductAdditional

        ' Combines the LIKE rules of GetDataTableLike with a caller-supplied sort.
        Using tpr As New TraceObject

            Dim dt As clsDtProductAdditional

            Try

                Dim asPredicates As New List(Of String)
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    ' String and non-string parameters may be mixed. For example, @ProductCode
                    ' "X%" plus a Guid @VehicleID gives one LIKE and one "=" predicate, joined by
                    ' AND.
                    If TypeOf param.Value Is String Then
                        asPredicates.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & param.ParameterName)
                    Else
                        asPredicates.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                    End If
                Next
                If asPredicates.Count > 0 Then
                    strSql += " WHERE " & Join(asPredicates.ToArray, " AND ")
                End If
                ' The sort list is appended after the WHERE clause exactly as given.
                strSql += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        ' The parameter objects are attached to this command here, so they cannot
                        ' be reused in another call afterwards.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtProductAdditional
                            ' The sort is applied by the server, so the rows arrive in dt already
                            ' in the requested order.
                            da.Fill(dt)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As ThreadAbortException
                tpr.Exception(ex)
                Throw
            Catch ex As Exception
                tpr.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

            ' Reached only when Fill completed; every failure path above ends in a Throw.
            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Looks up rows by the ProductAdditionalID key. When the ID is absent the result is an empty
    ''' table rather than Nothing, and Guid.Empty is queried like any other value.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal guidProductAdditionalID As Guid) As clsDtProductAdditional

        Using tpr As New TraceObject

            Dim dt As clsDtProductAdditional

            Try

                ' The filter is fixed in the text, so this overload needs no predicate loop and no
                ' '@' check.
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        ' AddWithValue infers the uniqueidentifier type from the Guid, so the key
                        ' is compared as a Guid and never converted through a string.
                        cmd.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtProductAdditional
                            da.Fill(dt)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As ThreadAbortException
                tpr.Exception(ex)
                Throw
            Catch ex As Exception
                tpr.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Same key lookup as GetDataTable(Guid). The sort only matters among rows that share this ID,
    ''' and an empty strOrderBy gives ORDER BY (SELECT NULL).
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidProductAdditionalID As Guid) As clsDtProductAdditional

        Using tpr As New TraceObject

            Dim dt As clsDtProductAdditional

            Try

                ' strOrderBy is concatenated exactly as given.
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        ' The placeholder name must match the one in the SQL text exactly,
                        ' including the leading '@'.
                        cmd.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtProductAdditional
                            da.Fill(dt)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As ThreadAbortException
                tpr.Exception(ex)
                Throw
            Catch ex As Exception
                tpr.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Use this function to retrieve all the data into a dataset.
    ''' </summary>
    ''' <returns>A clsDsProductAdditional dataset containing a table "ProductAdditional" with the data.</returns>
    Friend Shared Function GetDataSet() As clsDsProductAdditional

        ' Loads the entire table in one Fill, with no filter and no defined order.
        Using tpr As New TraceObject

            Dim ds As clsDsProductAdditional

            Try

                ' There is no WHERE clause, so the time and memory used grow with the table's
                ' size.
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            ds = New clsDsProductAdditional
                            ' Rows go into the dataset table named "ProductAdditional". The
                            ' adapter creates that table if the dataset lacks it and otherwise
                            ' adds the rows to the existing one.
                            da.Fill(ds, "ProductAdditional")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As ThreadAbortException
                ' The exception is traced first and then rethrown unchanged.
                tpr.Exception(ex)
                Throw
            Catch ex As Exception
                tpr.Exception(ex)
                ' The dataset-returning methods use the "GetDataSet" message prefix; the
                ' table-returning methods use "GetDataTable".
                Throw New ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

            Return ds

        End Using

    End Function

    ''' <summary>
    ''' Use this function to retrieve all the data into a dataset sorted by the specified field(s).
    ''' </summary>
    ''' <param name="strOrderBy">Field(s) to sort by.</param>
    ''' <returns>A clsDsProductAdditional dataset containing a table "ProductAdditional" with the data.</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsProductAdditional

        ' Returns the whole table, ordered by strOrderBy when one is given.
        Using tpr As New TraceObject

            Dim ds As clsDsProductAdditional

            Try

                ' The sort list is appended exactly as given, e.g. "[ProductCreated] DESC".
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            ds = New clsDsProductAdditional
                            ' The rows keep the server's sort order as they are added to the
                            ' "ProductAdditional" table.
                            da.Fill(ds, "ProductAdditional")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As ThreadAbortException
                tpr.Exception(ex)
                Throw
            Catch ex As Exception
                tpr.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

            Return ds

        End Using

    End Function

    ''' <summary>
    ''' Use this function to retrieve the data into a dataset filtered using predicates.
    ''' </summary>
    ''' <returns>A clsDsProductAdditional dataset containing a table "ProductAdditional" with the data.</returns>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsProductAdditional

        ' The filtering counterpart of GetDataSet(); every parameter becomes an equality
        ' predicate, even when its value is a string.
        Using tpr As New TraceObject

            Dim ds As clsDsProductAdditional

            Try

                Dim asPredicates As New List(Of String)
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    ' For example, a parameter "@VehicleID" produces "[VehicleID] = @VehicleID".
                    ' Unlike the LIKE overloads, a string value here is compared exactly, so "%"
                    ' inside it is matched literally.
                    asPredicates.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                Next
                ' Skipping WHERE when the list is empty keeps the SQL valid for a call with no
                ' parameters.
                If asPredicates.Count > 0 Then
                    strSql += " WHERE " & Join(asPredicates.ToArray, " AND ")
                End If

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        ' The parameters must be attached before Fill runs the command. Otherwise
                        ' the placeholders in the WHERE clause would have no values and the server
                        ' would reject the query.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            ds = New clsDsProductAdditional
                            da.Fill(ds, "ProductAdditional")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As ThreadAbortException
                tpr.Exception(ex)
                Throw
            Catch ex As Exception
                tpr.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

            Return ds

        End Using

    End Function

    ''' <summary>
    ''' Use this function to retrieve the data into a dataset filtered using predicates and sorted by the specified field(s).
    ''' </summary>
    ''' <param name="strOrderBy">Field(s) to sort by.</param>
    ''' <returns>A clsDsProductAdditional dataset containing a table "ProductAdditional" with the data.</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductAdditional

        ' Equality filters from the parameters plus the caller's sort, returned inside a dataset.
        Using tpr As New TraceObject

            Dim ds As clsDsProductAdditional

            Try

                Dim asPredicates As New List(Of String)
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    ' Each predicate is built from the name alone; the value reaches the server
                    ' only through the parameter bound below.
                    asPredicates.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                Next
                If asPredicates.Count > 0 Then
                    strSql += " WHERE " & Join(asPredicates.ToArray, " AND ")
                End If
                ' The text is inserted verbatim, for example "[ProductCreated] DESC,
                ' [ProductCode]", so every column it names must exist or the query fails and is
                ' wrapped below. An empty or Nothing value becomes (SELECT NULL), which meets the
                ' ORDER BY syntax without promising any order.
                strSql += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            ds = New clsDsProductAdditional
                            da.Fill(ds, "ProductAdditional")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As ThreadAbortException
                tpr.Exception(ex)
                Throw
            Catch ex As Exception
                tpr.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

            Return ds

        End Using

    End Function

    ''' <summary>
    ''' Use this function to retrieve the data into a dataset filtered using LIKE predicates.
    ''' </summary>
    ''' <returns>A clsDsProductAdditional dataset containing a table "ProductAdditional" with the data.</returns>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsProductAdditional

        ' The dataset version of GetDataTableLike: string-valued parameters use LIKE and all
        ' others use "=".
        Using tpr As New TraceObject

            Dim ds As clsDsProductAdditional

            Try

                Dim asPredicates As New List(Of String)
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    ' For example, @ProductAdditionalLabelName1 with the value "%Fresh%" matches
                    ' any label containing Fresh, while a Guid @VehicleID stays an exact
                    ' comparison.
                    If TypeOf param.Value Is String Then
                        asPredicates.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & param.ParameterName)
                    Else
                        asPredicates.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                    End If
                Next
                If asPredicates.Count > 0 Then
                    strSql += " WHERE " & Join(asPredicates.ToArray, " AND ")
                End If

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        ' These are the same objects the predicates were built from, so each name
                        ' in the WHERE clause has a matching value.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            ds = New clsDsProductAdditional
                            da.Fill(ds, "ProductAdditional")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As ThreadAbortException
                tpr.Exception(ex)
                Throw
            Catch ex As Exception
                tpr.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

            Return ds

        End Using

    End Function

    ''' <summary>
    ''' Use this function to retrieve the data into a dataset filtered using LIKE predicates and sorted by the specified field(s).
    ''' </summary>
    ''' <param name="strOrderBy">Field(s) to sort by.</param>
    ''' <returns>A clsDsProductAdditional dataset containing a table "ProductAdditional" with the data.</returns>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductAdditional

        ' The dataset version of GetDataTableLikeSort.
        Using tpr As New TraceObject

            Dim ds As clsDsProductAdditional

            Try

                Dim asPredicates As New List(Of String)
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    ' The test uses the value's runtime type, so a number passed as a string, such
                    ' as "5", is compared with LIKE rather than "=".
                    If TypeOf param.Value Is String Then
                        asPredicates.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & param.ParameterName)
                    Else
                        asPredicates.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                    End If
                Next
                If asPredicates.Count > 0 Then
                    strSql += " WHERE " & Join(asPredicates.ToArray, " AND ")
                End If
                ' Appended exactly as given after the optional WHERE clause.
                strSql += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        ' Binding happens after the SQL text is complete. The text itself never
                        ' contains values, only placeholders.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            ds = New clsDsProductAdditional
                            ' Each call returns a newly created dataset, so nothing carries over
                            ' from earlier calls.
                            da.Fill(ds, "ProductAdditional")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As ThreadAbortException
                tpr.Exception(ex)
                Throw
            Catch ex As Exception
                tpr.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

            Return ds

        End Using

    End Function

    ''' <summary>
    ''' Returns a dataset whose "ProductAdditional" table holds the rows with this key. The table is
    ''' empty when no row matches.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal guidProductAdditionalID As Guid) As clsDsProductAdditional

        Using tpr As New TraceObject

            Dim ds As clsDsProductAdditional

            Try

                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        ' The key is sent as a typed uniqueidentifier value, matching the
                        ' placeholder in the fixed WHERE clause.
                        cmd.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)
                        Using da As New SqlDataAdapter(cmd)
                            ds = New clsDsProductAdditional
                            ' Filling by table name keeps the result under "ProductAdditional",
                            ' the same table name the other dataset overloads use.
                            da.Fill(ds, "ProductAdditional")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As ThreadAbortException
                tpr.Exception(ex)
                Throw
            Catch ex As Exception
                tpr.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

            ' Reached only after a successful Fill, so ds is always a filled dataset here.
            Return ds

        End Using

    End Function

End Class
