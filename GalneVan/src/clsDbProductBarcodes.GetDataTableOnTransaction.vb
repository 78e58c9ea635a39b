' Reads rows from the ProductBarcodes table into a typed data table (clsDtProductBarcodes) or a
' typed data set (clsDsProductBarcodes), using a connection and transaction supplied by the
' caller. Each function builds one SELECT of the same four columns. It may add a WHERE clause
' built from SqlParameter names, a fixed two-column key filter, or an ORDER BY, and then fills the
' result through a SqlDataAdapter. The variants differ only in the shape of the filter (equality,
' LIKE for string values, or key) and in the result container. Every function runs inside a
' modPerformance.TraceObject and passes any failure to it. It then rethrows a ThreadAbortException
' unchanged and wraps any other error in an ApplicationException that keeps the original as its
' inner exception.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductBarcodes

    '// Get a data table
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDtProductBarcodes

        ' The trace object is disposed when the function leaves, whether by Return or by Throw,
        ' and only after the command and adapter nested inside it have been disposed.
        Using pt As New modPerformance.TraceObject

            ' Any failure while building the command or filling the table goes to the two Catch
            ' blocks below, and both report to pt before rethrowing.
            Try

                ' strOrderBy is inserted verbatim after ORDER BY.
                Dim strSql As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' stTransaction must be the transaction open on scConnection, or Nothing when none
                ' is pending, because SqlCommand will not run on a connection with a pending local
                ' transaction the command does not carry.
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    ' CommandTimeout is counted in seconds, so a query running longer than one
                    ' minute fails and reaches the caller as the wrapped ApplicationException.
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dtResult As New clsDtProductBarcodes
                        ' Fill maps result columns onto the typed table's columns by name, and a
                        ' query with no matching rows leaves an empty table rather than Nothing.
                        sdaAdapter.Fill(dtResult)
                        ' Return inside the Using blocks hands back dtResult after the adapter and
                        ' command are disposed, and the filled rows stay in the table.
                        Return dtResult
                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' ThreadAbortException is caught before the general handler so it is rethrown as
                ' itself with its stack intact instead of being wrapped.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                ' The original exception is kept as InnerException and its message is appended, so
                ' the caller sees both the table name and the database error text.
                Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    '// Get a data table
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtProductBarcodes

        Using pt As New modPerformance.TraceObject

            Try

                ' Holds one condition per parameter, and these are joined afterwards so no stray
                ' leading or trailing AND appears.
                Dim lsParamList As New List(Of String)

                Dim strSql As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                ' The column name comes from the parameter name itself, so each parameter must be
                ' named after a real column of ProductBarcodes. For example, "@fldProductCode" and
                ' "@fldProductAltSupplier" give " WHERE [fldProductCode] = @fldProductCode AND
                ' [fldProductAltSupplier] = @fldProductAltSupplier".
                For Each spParam As SqlParameter In aspParams
                    ' The check runs inside Try, so a name without "@" becomes the inner exception
                    ' of the outer "Error retrieving data" ApplicationException.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim strips "@" from both ends, so "@fldProductCode" yields "fldProductCode"
                    ' for the bracketed column while the right-hand side keeps the full
                    ' placeholder.
                    lsParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With an empty parameter list the WHERE clause is left out and every row of the
                ' table is returned.
                If lsParamList.Count > 0 Then
                    strSql &= " WHERE " & Join(lsParamList.ToArray, " AND ")
                End If

                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' These same SqlParameter objects supply values for the placeholders built
                    ' above, so their names match what the loop produced.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dtResult As New clsDtProductBarcodes
                        sdaAdapter.Fill(dtResult)
                        Return dtResult
                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    '// Get a data table
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtProductBarcodes

        Using pt As New modPerformance.TraceObject

            Try

                ' The filter is built exactly as in the ParamArray GetDataTable, with one "[col] =
                ' @col" per parameter joined by AND.
                Dim lsParamList As New List(Of String)

                Dim strSql As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                For Each spParam As SqlParameter In aspParams
                    ' Because the "@" check comes before any SQL runs, a badly named parameter
                    ' stops the query before the database is touched.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lsParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lsParamList.Count > 0 Then
                    strSql &= " WHERE " & Join(lsParamList.ToArray, " AND ")
                End If

                ' ORDER BY must come after the WHERE clause. strOrderBy is inserted verbatim, so
                ' it must be a valid order list such as "[fldProductCode] DESC".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' With "@fldProductCode" and strOrderBy "[fldProductAltBarcodes]", the text ends
                ' "WHERE [fldProductCode] = @fldProductCode ORDER BY [fldProductAltBarcodes]".
                ' With strOrderBy empty or Nothing, "ORDER BY (SELECT NULL)" keeps the statement
                ' valid but gives no defined row order.
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Only the WHERE placeholders need values, since the order list is plain text
                    ' with no parameters.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dtResult As New clsDtProductBarcodes
                        sdaAdapter.Fill(dtResult)
                        Return dtResult
                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    '// Get a data table
    Friend Shared Function GetDataTableLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtProductBarcodes

        Using pt As New modPerformance.TraceObject

            Try

                ' The operator for each parameter is chosen from the runtime type of its Value
                ' rather than from its SqlDbType.
                Dim lsParamList As New List(Of String)

                Dim strSql As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A String value is compared with LIKE, so the caller places wildcards such as
                    ' "%" in the value itself. "AB%" on "@fldProductCode" gives "[fldProductCode]
                    ' LIKE @fldProductCode" and matches codes that begin with AB. A string without
                    ' wildcards acts as an exact match.
                    If TypeOf spParam.Value Is String Then
                        lsParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Any other value, including Nothing and DBNull.Value, falls back to "=",
                        ' because TypeOf ... Is String is False for those.
                        lsParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Mixed example: "@fldProductCode" = "AB%" and "@fldProductAltBarcodes" = 5L give
                ' " WHERE [fldProductCode] LIKE @fldProductCode AND [fldProductAltBarcodes] =
                ' @fldProductAltBarcodes".
                If lsParamList.Count > 0 Then
                    strSql &= " WHERE " & Join(lsParamList.ToArray, " AND ")
                End If

                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The values go unchanged to the server, and LIKE patterns are evaluated
                    ' there, not in this code.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dtResult As New clsDtProductBarcodes
                        sdaAdapter.Fill(dtResult)
                        Return dtResult
                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    '// Get a data table
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtProductBarcodes

        Using pt As New modPerformance.TraceObject

            Try

                Dim lsParamList As New List(Of String)

                Dim strSql As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                ' LIKE or "=" is chosen per parameter just as in GetDataTableLike, so one call can
                ' mix pattern and exact filters.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        lsParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lsParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lsParamList.Count > 0 Then
                    strSql &= " WHERE " & Join(lsParamList.ToArray, " AND ")
                End If

                ' strOrderBy is inserted verbatim.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The finished text has the form SELECT ... WHERE ... ORDER BY ..., or SELECT ...
                ' ORDER BY ... when no parameters were passed.
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dtResult As New clsDtProductBarcodes
                        sdaAdapter.Fill(dtResult)
                        Return dtResult
                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    '// Get a data table on the primary key
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, strfldProductCode As String, lngfldProductAltBarcodes As Int64) As clsDtProductBarcodes

        Using pt As New modPerformance.TraceObject

            Try

                ' The filter is fixed to two columns, so no "@" check is needed, and the
                ' placeholder names are hard-coded to match the two AddWithValue calls.
                Dim strSql As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the .NET value, so the String becomes
                    ' nvarchar and the Int64 becomes bigint. A Nothing code leaves the parameter
                    ' without a value, and the server rejects that as a missing parameter.
                    scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                    scCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dtResult As New clsDtProductBarcodes
                        sdaAdapter.Fill(dtResult)
                        ' If no row has both values, the table comes back empty.
                        Return dtResult
                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    '// Get a data table on the primary key
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, strfldProductCode As String, lngfldProductAltBarcodes As Int64) As clsDtProductBarcodes

        Using pt As New modPerformance.TraceObject

            Try

                ' ORDER BY follows the fixed key filter, so it only orders the rows that share the
                ' given code and value. An empty strOrderBy falls back to "(SELECT NULL)".
                Dim strSql As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The parameters are bound the same way as in the key overload of
                    ' GetDataTable.
                    scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                    scCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dtResult As New clsDtProductBarcodes
                        sdaAdapter.Fill(dtResult)
                        Return dtResult
                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    '// Get data set
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsProductBarcodes

        Using pt As New modPerformance.TraceObject

            Try

                ' There is no filter and no ORDER BY, so all rows come back in whatever order the
                ' server produces.
                Dim strSql As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsResult As New clsDsProductBarcodes
                        ' The second argument is the source table name, so the rows go into the
                        ' data set's table named "ProductBarcodes", and Fill adds that table if
                        ' the set has none by that name.
                        sdaAdapter.Fill(dsResult, "ProductBarcodes")
                        ' The whole set is returned, and callers read the rows through its
                        ' "ProductBarcodes" table.
                        Return dsResult
                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                ' Errors from the data set functions name GetDataSet in their message, which sets
                ' them apart from the data table functions.
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    '// Get data set
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsProductBarcodes

        Using pt As New modPerformance.TraceObject

            Try

                ' This is the same as the unfiltered GetDataSet except that the order list is
                ' appended directly after the table name.
                Dim strSql As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsResult As New clsDsProductBarcodes
                        ' Rows go into the "ProductBarcodes" table after ORDER BY is applied.
                        sdaAdapter.Fill(dsResult, "ProductBarcodes")
                        Return dsResult
                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    '// Get data set
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsProductBarcodes

        Using pt As New modPerformance.TraceObject

            Try

                Dim lsParamList As New List(Of String)

                ' The equality filter is built as in the data table variant, giving "[col] = @col"
                ' per parameter joined by AND, or no WHERE at all when none is passed.
                Dim strSql As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lsParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lsParamList.Count > 0 Then
                    strSql &= " WHERE " & Join(lsParamList.ToArray, " AND ")
                End If

                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The parameter objects become part of this command's collection and supply
                    ' the values the WHERE placeholders refer to.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsResult As New clsDsProductBarcodes
                        ' Filtered rows land in the same "ProductBarcodes" table name as in the
                        ' unfiltered overload, so callers read them the same way.
                        sdaAdapter.Fill(dsResult, "ProductBarcodes")
                        Return dsResult
                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    '// Get data set
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsProductBarcodes

        Using pt As New modPerformance.TraceObject

            Try

                Dim lsParamList As New List(Of String)

                ' The SQL is assembled in three steps: base SELECT, then an optional WHERE, then a
                ' mandatory ORDER BY.
                Dim strSql As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lsParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lsParamList.Count > 0 Then
                    strSql &= " WHERE " & Join(lsParamList.ToArray, " AND ")
                End If

                ' With no parameters and strOrderBy "[fldProductAltSupplier]", the text becomes
                ' "... FROM [ProductBarcodes] ORDER BY [fldProductAltSupplier]".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsResult As New clsDsProductBarcodes
                        sdaAdapter.Fill(dsResult, "ProductBarcodes")
                        Return dsResult
                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    '// Get data set
    Friend Shared Function GetDataSetLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsProductBarcodes

        Using pt As New modPerformance.TraceObject

            Try

                Dim lsParamList As New List(Of String)

                ' The operator is chosen from each parameter's Value type, with LIKE for strings
                ' and "=" for anything else.
                Dim strSql As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Wildcards come from the value, so "%123" on "@fldProductAltSupplierCode"
                    ' matches supplier codes ending in 123.
                    If TypeOf spParam.Value Is String Then
                        lsParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lsParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lsParamList.Count > 0 Then
                    strSql &= " WHERE " & Join(lsParamList.ToArray, " AND ")
                End If

                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The values are sent unchanged, so a LIKE pattern reaches the server exactly
                    ' as the caller built it.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsResult As New clsDsProductBarcodes
                        sdaAdapter.Fill(dsResult, "ProductBarcodes")
                        Return dsResult
                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    '// Get data set
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsProductBarcodes

        Using pt As New modPerformance.TraceObject

            Try

                Dim lsParamList As New List(Of String)

                ' LIKE or "=" is chosen per parameter just as in GetDataSetLike, and the ORDER BY
                ' step below then runs on the filtered rows.
                Dim strSql As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        lsParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lsParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lsParamList.Count > 0 Then
                    strSql &= " WHERE " & Join(lsParamList.ToArray, " AND ")
                End If

                ' For example, a single "@fldProductCode" = "AB%" with strOrderBy
                ' "[fldProductCode] DESC" gives "WHERE [fldProductCode] LIKE @fldProductCode ORDER
                ' BY [fldProductCode] DESC".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsResult As New clsDsProductBarcodes
                        ' The rows are loaded into the "ProductBarcodes" table of the set in the
                        ' order the server returned them.
                        sdaAdapter.Fill(dsResult, "ProductBarcodes")
                        Return dsResult
                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using
    End Function

End Class
