' Reads rows of the ProductBarcodes table into typed tables, typed data sets or a single typed
' row, and every method selects the same four columns and differs only in how it builds the WHERE
' and ORDER BY clauses. Most methods open their own connection from g_strConnectionString, run the
' command with a 60-second timeout, fill a new container through a SqlDataAdapter and close the
' connection when the Using block ends; GetDataRow instead runs on a connection the caller
' supplies. The ParamArray overloads turn each SqlParameter's name into a column condition, so
' parameter names must also be column names. Every method runs inside a
' modPerformance.TraceObject, reports any exception to it, rethrows thread aborts unchanged and
' wraps all other errors in an ApplicationException that keeps the original as InnerException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductBarcodes




#Region "Generated Code"

    ''' <summary>
    ''' Returns a bare clsDtProductBarcodes table rather than a data set, holding the rows whose
    ''' fldProductCode and fldProductAltBarcodes both equal the arguments, sorted by strOrderBy.
    ''' Only the two key values travel as SQL parameters; strOrderBy becomes part of the SQL text as
    ''' it stands, so it must be a valid ORDER BY list such as "[fldProductAltSupplier] DESC".
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
            ByVal strfldProductCode As String, _
            ByVal lngfldProductAltBarcodes As Long) As clsDtProductBarcodes
        ' The trace object spans the whole method, including the Return, and is told about any
        ' exception through its Exception method before that exception leaves the method.
        Using _pt As New modPerformance.TraceObject
            Dim dtReturn As clsDtProductBarcodes
            Try
                ' When strOrderBy is Nothing or "", the clause becomes "ORDER BY (SELECT NULL)".
                ' SQL Server accepts this as an ORDER BY that imposes no particular order, so the
                ' statement stays valid without a sort column.
                Dim strSql As String = _
                    "SELECT " & _
                    "[fldProductCode], " & _
                    "[fldProductAltBarcodes], " & _
                    "[fldProductAltSupplier], " & _
                    "[fldProductAltSupplierCode] " & _
                    "FROM [ProductBarcodes]" & _
                    " WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


                ' Each call opens and disposes its own connection, so no connection state is
                ' shared between calls or kept by the class.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        ' CommandTimeout is in seconds, so a query still running after 60 seconds
                        ' fails and reaches the general Catch below.
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the .NET value: String maps to
                        ' nvarchar and Long to bigint. If the code argument is Nothing, the
                        ' parameter has no value, SQL Server rejects the query, and the error
                        ' comes back wrapped by the general Catch.
                        scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                        scCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' The table is created only after the connection and command are set
                            ' up. If anything fails earlier, control goes to a Catch that always
                            ' throws, so Return is reached only after Fill has succeeded.
                            dtReturn = New clsDtProductBarcodes
                            sdaAdapter.Fill(dtReturn)
                        End Using
                    End Using
                    ' Closes the connection on the normal path. On the exception path, disposal at
                    ' End Using closes it instead.
                    scConnection.Close()
                End Using
            Catch threadex As System.Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown unchanged, so callers see the abort itself
                ' and not an ApplicationException. This Catch has to come before the general one,
                ' which would otherwise catch the abort first.
                _pt.Exception(threadex)
                Throw
            Catch ex As Exception
                _pt.Exception(ex)
                ' The new message puts a method label and the table name in front of the inner
                ' message. The original exception is kept as InnerException for callers that need
                ' its type or SQL error details.
                Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
            Return dtReturn
        End Using
    End Function
    ''' <summary>
    ''' Returns every row of the table, with no WHERE and no ORDER BY, so row order is whatever the
    ''' server produces.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsProductBarcodes
        Using _pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsProductBarcodes
            Try
                Dim strSql As String = _
                    "SELECT " & _
                    "[fldProductCode], " & _
                    "[fldProductAltBarcodes], " & _
                    "[fldProductAltSupplier], " & _
                    "[fldProductAltSupplierCode] " & _
                    "FROM [ProductBarcodes]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsReturn = New clsDsProductBarcodes
                            ' Fill with a table name places the rows in the data set's table
                            ' called "ProductBarcodes". If clsDsProductBarcodes defines that
                            ' table, its typed columns receive the data; otherwise the adapter
                            ' adds a new table under that name.
                            sdaAdapter.Fill(dsReturn, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch threadex As System.Threading.ThreadAbortException
                ' Same abort handling as in the other methods: log the abort, then rethrow it
                ' without wrapping.
                _pt.Exception(threadex)
                Throw
            Catch ex As Exception
                _pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function
    ''' <summary>
    ''' Returns all rows sorted by strOrderBy. A Nothing or empty strOrderBy produces no particular
    ''' order, as in GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsProductBarcodes
        Using _pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsProductBarcodes
            Try
                ' strOrderBy is joined to the SQL text directly, so column names in it must match
                ' the four selected columns or other valid expressions, for example
                ' "[fldProductCode], [fldProductAltBarcodes]".
                Dim strSql As String = _
                    "SELECT " & _
                    "[fldProductCode], " & _
                    "[fldProductAltBarcodes], " & _
                    "[fldProductAltSupplier], " & _
                    "[fldProductAltSupplierCode] " & _
                    "FROM [ProductBarcodes]" & _
                    " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsReturn = New clsDsProductBarcodes
                            sdaAdapter.Fill(dsReturn, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch threadex As System.Threading.ThreadAbortException
                _pt.Exception(threadex)
                Throw
            Catch ex As Exception
                _pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsProductBarcodes
        Using _pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsProductBarcodes
            Try
                Dim aspParam As SqlParameter
                Dim lstWhere As New List(Of String)
                Dim strSql As String = _
                    "SELECT " & _
                    "[fldProductCode], " & _
                    "[fldProductAltBarcodes], " & _
                    "[fldProductAltSupplier], " & _
                    "[fldProductAltSupplierCode] " & _
                    "FROM [ProductBarcodes]"

                ' A name without a leading @ raises an ApplicationException inside the Try. The
                ' general Catch therefore wraps it again, and the caller gets
                ' "clsDbProductBarcodes.GetDataSet: Error retrieving data ... Parameter name
                ' missing leading '@'...". Checks run in order, so the first bad name stops the
                ' call before any connection is opened.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Trim("@"c) removes @ characters from both ends of the name to form the
                    ' column name, so "@fldProductCode" becomes "[fldProductCode] =
                    ' @fldProductCode". A name that is not a column of ProductBarcodes is only
                    ' rejected by the server when the query runs.
                    lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "]" & " = " & aspParam.ParameterName)
                Next
                ' With no parameters, no WHERE is added and the whole table is returned, exactly
                ' as GetDataSet() does. With two parameters the conditions are joined with AND, so
                ' a row must match both, for example "[fldProductCode] = @fldProductCode AND
                ' [fldProductAltBarcodes] = @fldProductAltBarcodes".
                If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The caller's parameter objects themselves are attached to the command.
                        ' Their names already match the placeholders written into the WHERE text,
                        ' so each value binds to its own condition.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsReturn = New clsDsProductBarcodes
                            sdaAdapter.Fill(dsReturn, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch threadex As System.Threading.ThreadAbortException
                _pt.Exception(threadex)
                Throw
            Catch ex As Exception
                _pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function
    ''' <summary>
    ''' Same equality filter as GetDataSet(ParamArray), with strOrderBy sorting the result. A
    ''' Nothing or empty strOrderBy falls back to "(SELECT NULL)".
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductBarcodes
        Using _pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsProductBarcodes
            Try
                Dim aspParam As SqlParameter
                Dim lstWhere As New List(Of String)
                Dim strSql As String = _
                    "SELECT " & _
                    "[fldProductCode], " & _
                    "[fldProductAltBarcodes], " & _
                    "[fldProductAltSupplier], " & _
                    "[fldProductAltSupplierCode] " & _
                    "FROM [ProductBarcodes]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        ' A bad name is reported before any SQL runs, and the general Catch wraps
                        ' the error with the GetDataSet label.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "]" & " = " & aspParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                ' ORDER BY is appended only after the optional WHERE, because SQL requires that
                ' order. Moving this line above the WHERE step would produce invalid SQL.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Any parameters passed are bound here; when none are passed, the query
                        ' has no placeholders and AddRange adds nothing.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsReturn = New clsDsProductBarcodes
                            sdaAdapter.Fill(dsReturn, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch threadex As System.Threading.ThreadAbortException
                _pt.Exception(threadex)
                Throw
            Catch ex As Exception
                _pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function
    ''' <summary>
    ''' Like GetDataSet(ParamArray), except that parameters whose Value is a String are compared
    ''' with LIKE, so callers can pass patterns.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsProductBarcodes
        Using _pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsProductBarcodes
            Try
                Dim aspParam As SqlParameter
                Dim lstWhere As New List(Of String)
                Dim strSql As String = _
                    "SELECT " & _
                    "[fldProductCode], " & _
                    "[fldProductAltBarcodes], " & _
                    "[fldProductAltSupplier], " & _
                    "[fldProductAltSupplierCode] " & _
                    "FROM [ProductBarcodes]"

                ' The leading-@ check comes before the operator choice, so an invalid name fails
                ' whatever its value type.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' The operator depends on the runtime type of Value, not on SqlDbType. No
                    ' wildcards are added, so a caller wanting a prefix match passes "AB%". A
                    ' string without % or _ then behaves like equality, and a Nothing value is not
                    ' a String, so it gets "=".
                    If TypeOf aspParam.Value Is String Then
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "]" & " LIKE " & aspParam.ParameterName)
                    Else
                        ' Numbers and other non-string values keep exact matching. For example, a
                        ' Long of 123 under "@fldProductAltBarcodes" gives
                        ' "[fldProductAltBarcodes] = @fldProductAltBarcodes".
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "]" & " = " & aspParam.ParameterName)
                    End If
                Next
                ' Mixed conditions are joined with AND. For example, "AB%" for the code and 123
                ' for the barcode yields "WHERE [fldProductCode] LIKE @fldProductCode AND
                ' [fldProductAltBarcodes] = @fldProductAltBarcodes".
                If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsReturn = New clsDsProductBarcodes
                            sdaAdapter.Fill(dsReturn, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch threadex As System.Threading.ThreadAbortException
                _pt.Exception(threadex)
                Throw
            Catch ex As Exception
                _pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function
    ''' <summary>
    ''' Combines the LIKE-or-equality filter of GetDataSetLike with the ORDER BY handling of
    ''' GetDataSetSort.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductBarcodes
        Using _pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsProductBarcodes
            Try
                Dim aspParam As SqlParameter
                Dim lstWhere As New List(Of String)
                Dim strSql As String = _
                    "SELECT " & _
                    "[fldProductCode], " & _
                    "[fldProductAltBarcodes], " & _
                    "[fldProductAltSupplier], " & _
                    "[fldProductAltSupplierCode] " & _
                    "FROM [ProductBarcodes]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' As in GetDataSetLike, String values get LIKE and all other values, including
                    ' Nothing, get "=".
                    If TypeOf aspParam.Value Is String Then
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "]" & " LIKE " & aspParam.ParameterName)
                    Else
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "]" & " = " & aspParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                ' Added after the WHERE clause, which SQL syntax requires. An empty strOrderBy
                ' gives "(SELECT NULL)", so the statement always ends in a valid ORDER BY.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsReturn = New clsDsProductBarcodes
                            sdaAdapter.Fill(dsReturn, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch threadex As System.Threading.ThreadAbortException
                _pt.Exception(threadex)
                Throw
            Catch ex As Exception
                _pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function
    ''' <summary>
    ''' Returns a data set holding the rows whose code and alternate barcode equal the arguments. It
    ''' is the unsorted, data-set form of the key lookup in GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Long) As clsDsProductBarcodes
        Using _pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsProductBarcodes
            Try
                Dim strSql As String = _
                    "SELECT " & _
                    "[fldProductCode], " & _
                    "[fldProductAltBarcodes], " & _
                    "[fldProductAltSupplier], " & _
                    "[fldProductAltSupplierCode] " & _
                    "FROM [ProductBarcodes]" & _
                    " WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Types are inferred from the arguments (nvarchar for the code, bigint for
                        ' the barcode), and a Nothing code makes the query fail as in
                        ' GetDataTableSort.
                        scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                        scCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsReturn = New clsDsProductBarcodes
                            sdaAdapter.Fill(dsReturn, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch threadex As System.Threading.ThreadAbortException
                _pt.Exception(threadex)
                Throw
            Catch ex As Exception
                _pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function
    ''' <summary>
    ''' Same key lookup as GetDataSet(code, barcode), sorted by strOrderBy, whose text is placed
    ''' after the fixed WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
            ByVal strfldProductCode As String, _
            ByVal lngfldProductAltBarcodes As Long) As clsDsProductBarcodes
        Using _pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsProductBarcodes
            Try
                ' The WHERE and ORDER BY parts are built in one expression here, because the key
                ' conditions are fixed rather than built from a list.
                Dim strSql As String = _
                    "SELECT " & _
                    "[fldProductCode], " & _
                    "[fldProductAltBarcodes], " & _
                    "[fldProductAltSupplier], " & _
                    "[fldProductAltSupplierCode] " & _
                    "FROM [ProductBarcodes]" & _
                    " WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                        scCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsReturn = New clsDsProductBarcodes
                            sdaAdapter.Fill(dsReturn, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch threadex As System.Threading.ThreadAbortException
                _pt.Exception(threadex)
                Throw
            Catch ex As Exception
                _pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function
    ''' <summary>
    ''' Runs the same query as GetDataSet(code, barcode) and differs only in the label in its error
    ''' message. It returns a data set, not a row, so callers take the record from the
    ''' "ProductBarcodes" table and must handle the case of zero rows.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal strfldProductCode As String, _
            ByVal lngfldProductAltBarcodes As Long) As clsDsProductBarcodes
        Using _pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsProductBarcodes
            Try
                Dim strSql As String = _
                    "SELECT " & _
                    "[fldProductCode], " & _
                    "[fldProductAltBarcodes], " & _
                    "[fldProductAltSupplier], " & _
                    "[fldProductAltSupplierCode] " & _
                    "FROM [ProductBarcodes]" & _
                    " WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                        scCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsReturn = New clsDsProductBarcodes
                            ' With no match, the table is filled with zero rows and the data set
                            ' is still returned rather than Nothing.
                            sdaAdapter.Fill(dsReturn, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch threadex As System.Threading.ThreadAbortException
                _pt.Exception(threadex)
                Throw
            Catch ex As Exception
                _pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetRecord: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' Builds exactly the same equality WHERE as GetDataSet(ParamArray). It is not limited to one
    ''' row, and an empty parameter list returns the whole table.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsProductBarcodes
        Using _pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsProductBarcodes
            Try
                Dim aspParam As SqlParameter
                Dim lstWhere As New List(Of String)
                Dim strSql As String = _
                    "SELECT " & _
                    "[fldProductCode], " & _
                    "[fldProductAltBarcodes], " & _
                    "[fldProductAltSupplier], " & _
                    "[fldProductAltSupplierCode] " & _
                    "FROM [ProductBarcodes]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' The column name comes from the parameter name with its @ stripped, so
                    ' "@fldProductCode" filters [fldProductCode].
                    lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "]" & " = " & aspParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsReturn = New clsDsProductBarcodes
                            sdaAdapter.Fill(dsReturn, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch threadex As System.Threading.ThreadAbortException
                _pt.Exception(threadex)
                Throw
            Catch ex As Exception
                _pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetRecord: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function
    ''' <summary>
    ''' Same LIKE-or-equality rule as GetDataSetLike, reported under the GetRecord label. A string
    ''' pattern can match many rows, all of which end up in the returned data set.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsProductBarcodes
        Using _pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsProductBarcodes
            Try
                Dim aspParam As SqlParameter
                Dim lstWhere As New List(Of String)
                Dim strSql As String = _
                    "SELECT " & _
                    "[fldProductCode], " & _
                    "[fldProductAltBarcodes], " & _
                    "[fldProductAltSupplier], " & _
                    "[fldProductAltSupplierCode] " & _
                    "FROM [ProductBarcodes]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' String values switch the condition to LIKE; the caller supplies any % or _
                    ' wildcards.
                    If TypeOf aspParam.Value Is String Then
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "]" & " LIKE " & aspParam.ParameterName)
                    Else
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "]" & " = " & aspParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsReturn = New clsDsProductBarcodes
                            sdaAdapter.Fill(dsReturn, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch threadex As System.Threading.ThreadAbortException
                _pt.Exception(threadex)
                Throw
            Catch ex As Exception
                _pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetRecord: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function
    ''' <summary>
    ''' Returns the first row the server yields from the whole table, or Nothing if the table is
    ''' empty. The caller supplies the connection and stays responsible for it, since this method
    ''' never disposes it.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrProductBarcodes
        Using _pt As New modPerformance.TraceObject
            Dim drReturn As clsDrProductBarcodes = Nothing
            Try
                Dim strSql As String = _
                    "SELECT " & _
                    "[fldProductCode], " & _
                    "[fldProductAltBarcodes], " & _
                    "[fldProductAltSupplier], " & _
                    "[fldProductAltSupplierCode] " & _
                    "FROM [ProductBarcodes]"

                ' The command runs on the caller's connection without opening it.
                ' SqlDataAdapter.Fill opens a closed connection and closes it again afterward, and
                ' leaves an already open connection open, so the caller's connection state is
                ' preserved.
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' The temporary typed table exists only to receive the rows before the
                        ' first one is taken.
                        Using dtSingleRow As New clsDtProductBarcodes
                            sdaAdapter.Fill(dtSingleRow)
                            ' There is no WHERE or ORDER BY, so the row chosen is whichever comes
                            ' back first and may differ between calls.
                            If dtSingleRow.Rows.Count > 0 Then
                                ' DirectCast requires the typed table's rows to be
                                ' clsDrProductBarcodes instances; if the cast fails, the
                                ' InvalidCastException is wrapped by the general Catch below.
                                drReturn = DirectCast(dtSingleRow.Rows(0), clsDrProductBarcodes)
                            End If
                        End Using
                    End Using
                End Using
            Catch threadex As System.Threading.ThreadAbortException
                _pt.Exception(threadex)
                Throw
            Catch ex As Exception
                _pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataRow: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
            ' Nothing is returned when the table has no rows, so callers must check for it before
            ' reading any field.
            Return drReturn
        End Using
    End Function


#End Region


End Class
