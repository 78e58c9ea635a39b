' Reads rows of the CUSTOMER table over a caller-supplied SqlConnection and returns them either in
' a typed clsDtCUSTOMER table or in a typed clsDsCUSTOMER data set under the table name
' "CUSTOMER". Every method selects the same sixteen columns, then may add a WHERE clause built
' from the caller's SqlParameter names and joined with AND, and may add an ORDER BY clause taken
' as text from the caller. The Like variants compare string-valued parameters with LIKE and all
' others with equality, while the Long overloads filter on fldCustomerID alone. Each method runs
' inside a TraceObject and passes any exception to it. A thread abort is rethrown unchanged, and
' every other failure is wrapped in an ApplicationException that keeps the original as its inner
' exception.
Option Strict On
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbCUSTOMER


#Region "Table data retrieval"


    ''' <summary>Returns all columns and rows from table CUSTOMER</summary>
    ''' <param name="scConnection">SQL connection</param>
    ''' <param name="aspParams">Search parameters in format "@columnName"</param>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtCUSTOMER

        ' The TraceObject lives for the whole call, so it is disposed after the result is returned
        ' or after an exception leaves the method, and both catch blocks below report to it.
        Using trace As New TraceObject

            Try
                Dim strSelect As String
                ' strWhere collects one condition per parameter; when aspParams is empty the list
                ' stays empty, no WHERE clause is added and every row is returned.
                Dim strWhere As New List(Of String)

                ' SqlDataAdapter.Fill maps these column names onto clsDtCUSTOMER's columns by
                ' name, so a column added or renamed here must match the typed table or it will
                ' not land in the expected typed column.
                strSelect = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], " & _
                            "[fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] " & _
                            "FROM [CUSTOMER]"

                For Each p As SqlParameter In aspParams
                    ' The parameter name does double duty: with the '@' it is the SQL variable,
                    ' and without it it is the column name. A name without '@' is rejected here,
                    ' before any SQL is sent.
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    ' Trim strips '@' from both ends, so "@fldCustomerCity" becomes
                    ' "[fldCustomerCity] = @fldCustomerCity". The name must match a CUSTOMER
                    ' column, or the server rejects the query with an invalid column error, which
                    ' reaches the caller wrapped by the general catch.
                    strWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next

                ' Example: parameters @fldCustomerState and @fldCustomerActive give " WHERE
                ' [fldCustomerState] = @fldCustomerState AND [fldCustomerActive] =
                ' @fldCustomerActive", so a row must meet every condition; OR cannot be expressed
                ' through this method.
                If strWhere.Count > 0 Then strSelect &= " WHERE " & Join(strWhere.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSelect, scConnection)
                    ' The timeout is in seconds: a query running longer than five seconds fails
                    ' with a SqlException, which the general catch wraps.
                    scCommand.CommandTimeout = 5
                    ' The same parameter objects that produced the WHERE text are bound here, so
                    ' each placeholder gets exactly one value. Passing the same name twice repeats
                    ' both the condition and the variable, and SQL Server rejects the duplicate
                    ' declaration.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dt As New clsDtCUSTOMER()
                        ' Fill opens scConnection if it is closed and closes it again afterwards,
                        ' but leaves an already open connection open, so the caller's connection
                        ' state is the same before and after.
                        sdaAdapter.Fill(dt)
                        ' Returning inside the Using blocks disposes the adapter, the command and
                        ' the trace object on the way out, while the filled table goes to the
                        ' caller.
                        Return dt
                    End Using
                End Using

            Catch exThread As ThreadAbortException
                ' This clause must stay ahead of the general one, because catch clauses are tried
                ' in order and the general clause would otherwise wrap the abort in an
                ' ApplicationException.
                trace.Exception(exThread)
                ' Throw with no argument rethrows the abort with its original stack trace.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The original message is appended and the exception is kept as InnerException, so
                ' a timeout or an invalid-column error shows its own text after the fixed prefix.
                Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>Returns all columns and rows from table CUSTOMER</summary>
    ''' <param name="strOrderBy">Custom ORDER BY clause. Example: "[MyColumn] DESC, [MyColumn2]"</param>
    ''' <param name="scConnection">SQL connection</param>
    ''' <param name="aspParams">Search parameters in format "@columnName"</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtCUSTOMER

        Using trace As New TraceObject

            Try
                Dim strSelect As String
                Dim strWhere As New List(Of String)

                strSelect = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], " & _
                            "[fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] " & _
                            "FROM [CUSTOMER]"

                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    strWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next

                ' The WHERE clause is built exactly as in the unsorted overload, and it has to
                ' come first because SQL requires ORDER BY after WHERE.
                If strWhere.Count > 0 Then strSelect &= " WHERE " & Join(strWhere.ToArray, " AND ")

                ' strOrderBy is pasted in as SQL text, not bound as a parameter, so it must be a
                ' valid sort list such as "[fldCustomerName] DESC, [fldCustomerCode]". An empty
                ' string or Nothing leaves a bare ORDER BY, which the server rejects and the catch
                ' below wraps.
                strSelect &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dt As New clsDtCUSTOMER()
                        sdaAdapter.Fill(dt)
                        ' Fill adds rows in the order the reader returns them, so the table keeps
                        ' the sequence requested by strOrderBy.
                        Return dt
                    End Using
                End Using

            Catch exThread As ThreadAbortException
                trace.Exception(exThread)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>Returns all columns and rows from table CUSTOMER</summary>
    ''' <param name="scConnection">SQL connection</param>
    ''' <param name="aspParams">Search parameters in format "@columnName". Strings will search with wildcard support, all other data types don't.</param>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtCUSTOMER

        Using trace As New TraceObject

            Try
                Dim strSelect As String
                Dim strWhere As New List(Of String)

                strSelect = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], " & _
                            "[fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] " & _
                            "FROM [CUSTOMER]"

                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    ' TypeOf tests the .NET type of Value, not the parameter's SqlDbType. A String
                    ' value therefore gets LIKE, while a DBNull or Nothing value falls through to
                    ' the equality branch.
                    If TypeOf p.Value Is String Then
                        ' No wildcards are added here, so the value must carry its own '%' or '_'.
                        ' For example, "Smi%" matches names beginning with Smi, while "Smith"
                        ' without wildcards matches only that exact text.
                        strWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        ' Numbers, dates, Booleans and other non-string values keep an exact
                        ' match. For example, @fldCustomerActive with True gives
                        ' "[fldCustomerActive] = @fldCustomerActive".
                        strWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next

                ' Mixed example: @fldCustomerName = "A%" and @fldCustomerActive = True give "
                ' WHERE [fldCustomerName] LIKE @fldCustomerName AND [fldCustomerActive] =
                ' @fldCustomerActive".
                If strWhere.Count > 0 Then strSelect &= " WHERE " & Join(strWhere.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 5
                    ' Only the names become SQL text; the values, wildcard characters included,
                    ' travel as bound parameters.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dt As New clsDtCUSTOMER()
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch exThread As ThreadAbortException
                trace.Exception(exThread)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>Returns all columns and rows from table CUSTOMER</summary>
    ''' <param name="strOrderBy">Custom ORDER BY clause. Example: "[MyColumn] DESC, [MyColumn2]"</param>
    ''' <param name="scConnection">SQL connection</param>
    ''' <param name="aspParams">Search parameters in format "@columnName". Strings will search with wildcard support, all other data types don't.</param>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtCUSTOMER

        Using trace As New TraceObject

            Try
                Dim strSelect As String
                Dim strWhere As New List(Of String)

                strSelect = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], " & _
                            "[fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] " & _
                            "FROM [CUSTOMER]"

                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    ' The operator is chosen per parameter from its Value at call time, so the
                    ' same parameter name can produce LIKE on one call and equality on the next if
                    ' its value's type changes.
                    If TypeOf p.Value Is String Then
                        strWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        strWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next

                If strWhere.Count > 0 Then strSelect &= " WHERE " & Join(strWhere.ToArray, " AND ")

                ' With no parameters there is no WHERE, and the statement ends "FROM [CUSTOMER]
                ' ORDER BY " followed by strOrderBy.
                strSelect &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dt As New clsDtCUSTOMER()
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch exThread As ThreadAbortException
                trace.Exception(exThread)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>Returns all columns and rows from table CUSTOMER filtered by the primary key</summary>
    ''' <param name="scConnection">SQL connection</param>
    ''' <param name="lngfldCustomerID">Filter by CustomerID</param>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal lngfldCustomerID As Long) As clsDtCUSTOMER

        Using trace As New TraceObject

            Try
                Dim strSelect As String

                ' The filter here is fixed text with one placeholder, so no name check or WHERE
                ' assembly is needed.
                strSelect = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], " & _
                            "[fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] " & _
                            "FROM [CUSTOMER] WHERE [fldCustomerID] = @fldCustomerID"

                Using scCommand As New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 5
                    ' AddWithValue infers the SQL type from the Long, binding the placeholder as
                    ' bigint. The name must match "@fldCustomerID" in the text exactly or the
                    ' server reports an undeclared variable.
                    scCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dt As New clsDtCUSTOMER()
                        sdaAdapter.Fill(dt)
                        ' An ID with no matching row yields an empty clsDtCUSTOMER rather than
                        ' Nothing, so callers test the row count.
                        Return dt
                    End Using
                End Using

            Catch exThread As ThreadAbortException
                trace.Exception(exThread)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>Returns all columns and rows from table CUSTOMER filtered by the primary key</summary>
    ''' <param name="strOrderBy">Custom ORDER BY clause. Example: "[MyColumn] DESC, [MyColumn2]"</param>
    ''' <param name="scConnection">SQL connection</param>
    ''' <param name="lngfldCustomerID">Filter by CustomerID</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldCustomerID As Long) As clsDtCUSTOMER

        Using trace As New TraceObject

            Try
                Dim strSelect As String

                strSelect = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], " & _
                            "[fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] " & _
                            "FROM [CUSTOMER] WHERE [fldCustomerID] = @fldCustomerID"

                ' The sort clause follows the fixed WHERE. It must still be valid SQL even though
                ' it only orders the rows matching one ID.
                strSelect &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 5
                    ' The value is bound the same way as in the unsorted ID overload, so both
                    ' methods return the same rows and differ only in order.
                    scCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dt As New clsDtCUSTOMER()
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch exThread As ThreadAbortException
                trace.Exception(exThread)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

        End Using

    End Function


#End Region

#Region "DataSet retrieval - CUSTOMER"

    ''' <summary>Returns all columns and rows from table CUSTOMER</summary>
    ''' <param name="scConnection">SQL connection</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsCUSTOMER

        Using trace As New TraceObject

            Try
                Dim strSelect As String

                ' There is no filter and no parameter, so every row of CUSTOMER is read.
                strSelect = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], " & _
                            "[fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] " & _
                            "FROM [CUSTOMER]"

                Using scCommand As New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim ds As New clsDsCUSTOMER()
                        ' The name "CUSTOMER" tells Fill which table of the data set to load; if
                        ' the data set has no table by that name, Fill creates one.
                        sdaAdapter.Fill(ds, "CUSTOMER")
                        Return ds
                    End Using
                End Using

            Catch exThread As ThreadAbortException
                trace.Exception(exThread)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Failures from the data set methods carry the GetDataSet prefix, which separates
                ' them in logs from the table methods above.
                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>Returns all columns and rows from table CUSTOMER</summary>
    ''' <param name="strOrderBy">Custom ORDER BY clause. Example: "[MyColumn] DESC, [MyColumn2]"</param>
    ''' <param name="scConnection">SQL connection</param>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsCUSTOMER

        Using trace As New TraceObject

            Try
                Dim strSelect As String

                strSelect = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], " & _
                            "[fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] " & _
                            "FROM [CUSTOMER]"

                ' With no WHERE clause, ORDER BY follows FROM directly, for example "FROM
                ' [CUSTOMER] ORDER BY [fldCustomerCode]".
                strSelect &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim ds As New clsDsCUSTOMER()
                        sdaAdapter.Fill(ds, "CUSTOMER")
                        ' The data set table holds the rows in the requested sequence, since Fill
                        ' appends them as they are read.
                        Return ds
                    End Using
                End Using

            Catch exThread As ThreadAbortException
                trace.Exception(exThread)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>Returns all columns and rows from table CUSTOMER</summary>
    ''' <param name="scConnection">SQL connection</param>
    ''' <param name="aspParams">Search parameters in format "@columnName"</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsCUSTOMER

        Using trace As New TraceObject

            Try
                Dim strSelect As String
                Dim strWhere As New List(Of String)

                strSelect = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], " & _
                            "[fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] " & _
                            "FROM [CUSTOMER]"

                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    ' The conditions are the same as in the GetDataTable overload, so both return
                    ' the same rows and differ only in the container.
                    strWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next

                ' All conditions are combined with AND; an empty aspParams leaves the full table.
                If strWhere.Count > 0 Then strSelect &= " WHERE " & Join(strWhere.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim ds As New clsDsCUSTOMER()
                        ' The rows land in the data set's CUSTOMER table, and the whole data set
                        ' is returned to the caller.
                        sdaAdapter.Fill(ds, "CUSTOMER")
                        Return ds
                    End Using
                End Using

            Catch exThread As ThreadAbortException
                trace.Exception(exThread)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>Returns all columns and rows from table CUSTOMER</summary>
    ''' <param name="strOrderBy">Custom ORDER BY clause. Example: "[MyColumn] DESC, [MyColumn2]"</param>
    ''' <param name="scConnection">SQL connection</param>
    ''' <param name="aspParams">Search parameters in format "@columnName"</param>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsCUSTOMER

        Using trace As New TraceObject

            Try
                Dim strSelect As String
                Dim strWhere As New List(Of String)

                strSelect = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], " & _
                            "[fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] " & _
                            "FROM [CUSTOMER]"

                For Each p As SqlParameter In aspParams

                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If

                    ' The '@' check above runs before this line, so every name reaching here
                    ' yields both a column reference and a matching placeholder.
                    strWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)

                Next

                If strWhere.Count > 0 Then strSelect &= " WHERE " & Join(strWhere.ToArray, " AND ")

                ' The sort is appended after the WHERE assembled from the parameters, so filtering
                ' and ordering can be combined in one call.
                strSelect &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 5
                    ' Without this binding the placeholders named in the WHERE text would have no
                    ' values and the server would reject the query.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim ds As New clsDsCUSTOMER()
                        sdaAdapter.Fill(ds, "CUSTOMER")
                        Return ds
                    End Using
                End Using

            Catch exThread As ThreadAbortException
                trace.Exception(exThread)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>Returns all columns and rows from table CUSTOMER</summary>
    ''' <param name="scConnection">SQL connection</param>
    ''' <param name="aspParams">Search parameters in format "@columnName". Strings will search with wildcard support, all other data types don't.</param>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsCUSTOMER

        Using trace As New TraceObject

            Try
                Dim strSelect As String
                Dim strWhere As New List(Of String)

                strSelect = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], " & _
                            "[fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] " & _
                            "FROM [CUSTOMER]"

                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    ' String values get LIKE and all others get equality, as in GetDataTableLike,
                    ' but the results are filled into the data set.
                    If TypeOf p.Value Is String Then
                        strWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        strWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next

                If strWhere.Count > 0 Then strSelect &= " WHERE " & Join(strWhere.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 5
                    ' Wildcards in string values reach the server unchanged as parameter values,
                    ' where LIKE interprets them.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim ds As New clsDsCUSTOMER()
                        sdaAdapter.Fill(ds, "CUSTOMER")
                        Return ds
                    End Using
                End Using

            Catch exThread As ThreadAbortException
                trace.Exception(exThread)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>Returns all columns and rows from table CUSTOMER</summary>
    ''' <param name="strOrderBy">Custom ORDER BY clause. Example: "[MyColumn] DESC, [MyColumn2]"</param>
    ''' <param name="scConnection">SQL connection</param>
    ''' <param name="aspParams">Search parameters in format "@columnName". Strings will search with wildcard support, all other data types don't.</param>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsCUSTOMER

        Using trace As New TraceObject

            Try
                Dim strSelect As String
                Dim strWhere As New List(Of String)

                strSelect = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], " & _
                            "[fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] " & _
                            "FROM [CUSTOMER]"

                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    ' The choice is made per parameter, so one call can mix LIKE on text columns
                    ' with exact matches on other columns.
                    If TypeOf p.Value Is String Then
                        strWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        strWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next

                If strWhere.Count > 0 Then strSelect &= " WHERE " & Join(strWhere.ToArray, " AND ")

                ' The ORDER BY text comes last, after whatever mix of LIKE and equality conditions
                ' was built above.
                strSelect &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim ds As New clsDsCUSTOMER()
                        sdaAdapter.Fill(ds, "CUSTOMER")
                        ' The data set's CUSTOMER table receives the filtered, sorted rows, and
                        ' the data set goes back to the caller.
                        Return ds
                    End Using
                End Using

            Catch exThread As ThreadAbortException
                trace.Exception(exThread)
                ' As everywhere in this class, the abort is rethrown before the general catch can
                ' wrap it.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

        End Using

    End Function


#End Region

End Class
