' Runs read-only SELECT queries against the [ProductCategory] table, always returning the same ten
' columns, either in a clsDtProductCategory table or in a clsDsProductCategory dataset. Each
' method takes a caller-owned SqlConnection and SqlTransaction, so the reads can run inside work
' the caller already has open. The overloads differ only in how the WHERE and ORDER BY text is put
' together: no filter, a single fldProductCategoryID, or a ParamArray of SqlParameters whose names
' double as column names. Every method builds its SQL, runs it through a SqlDataAdapter with a
' 60-second timeout, and wraps any error in an ApplicationException after passing it to the trace
' object.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductCategory

    ''' <summary>
    ''' Returns ProductCategory rows that match every supplied parameter by equality, in the order
    ''' given by strOrderBy. With no parameters, all rows come back.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtProductCategory
        Using otrace As New TraceObject
            Try
                ' Collects one "[column] = @column" fragment per parameter; the fragments are
                ' joined with AND below.
                Dim lstWheres As New List(Of String)
                Dim strSQL As String = "SELECT " _
                               & "[fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " _
                        & "FROM [ProductCategory]"

                ' Each parameter's name is also used as the column it filters. For example,
                ' @ProductID = 5 and @fldProductCategoryActive = True give WHERE [ProductID] =
                ' @ProductID AND [fldProductCategoryActive] = @fldProductCategoryActive. If the
                ' same name is passed twice, the server rejects the command because the variable
                ' is declared twice, and that error is wrapped below.
                For Each sp As SqlParameter In aspParams
                    ' The check runs inside the Try block. A name without '@' therefore reaches
                    ' the general Catch and is rethrown as the "Error retrieving data"
                    ' ApplicationException, with this message kept as the inner exception.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Trim strips '@' from both ends of the name, so "@ProductID" becomes the
                    ' bracketed column [ProductID], while the unchanged name stays as the
                    ' parameter placeholder.
                    lstWheres.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                Next
                ' An empty ParamArray leaves the query with no WHERE clause, so the whole table is
                ' read.
                If lstWheres.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWheres.ToArray(), " AND ")
                End If

                ' The order text is appended as-is after any WHERE clause, so it must be valid
                ' ORDER BY content such as "[ProductCategorySortOrder],
                ' [fldProductCategoryDescription]".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The transaction is handed to the command. If the connection has a pending
                ' transaction, ADO.NET refuses to run a command that is not enlisted in it. A
                ' non-Nothing stTransaction must belong to scConnection.
                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Sixty seconds, instead of the default thirty, before the server call is
                    ' abandoned with a timeout exception.
                    cmd.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached to this command, not
                    ' copies. ADO.NET will not add a parameter that is already held by another
                    ' command's collection.
                    cmd.Parameters.AddRange(aspParams)

                    Using da As New SqlDataAdapter(cmd)
                        Dim dtProductCategory As New clsDtProductCategory
                        ' Fill opens the connection itself if it is closed and closes it again
                        ' afterwards. An open connection, which any transaction needs, is left
                        ' open. A query that matches nothing yields an empty table, not an error.
                        da.Fill(dtProductCategory)
                        GetDataTableSort = dtProductCategory
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is traced, then rethrown unchanged so that it is not hidden
                ' inside an ApplicationException.
                otrace.Exception(ex)
                Throw
            Catch ex As Exception
                ' Every other failure, including the '@' check above, SQL errors and timeouts, is
                ' traced and then wrapped. The original exception stays available as
                ' InnerException.
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same as the parameter filter above, except that string values are matched with LIKE. No
    ''' ORDER BY is added, so row order is whatever the server returns.
    ''' </summary>
    Friend Shared Function GetDataTableLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtProductCategory
        Using otrace As New TraceObject
            Try
                Dim lstWheres As New List(Of String)
                Dim strSQL As String = "SELECT " _
                               & "[fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " _
                        & "FROM [ProductCategory]"

                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' A String value is compared with LIKE, so the caller supplies any wildcards.
                    ' For example, @fldProductCategoryDescription = "Bev%" matches every
                    ' description starting with "Bev". A value with no wildcard behaves like
                    ' equality.
                    If TypeOf sp.Value Is String Then
                        lstWheres.Add("[" & sp.ParameterName.Trim("@") & "] LIKE " & sp.ParameterName)
                    Else
                        ' Non-string values such as Long, Boolean or DBNull fall back to '='. With
                        ' DBNull the comparison is against SQL NULL, which under the default
                        ' ANSI_NULLS setting matches no rows.
                        lstWheres.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                    End If
                Next
                If lstWheres.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWheres.ToArray(), " AND ")
                End If

                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    ' The parameters are attached only after the WHERE text has been built from
                    ' their names, so the placeholders and the collection always line up one to
                    ' one.
                    cmd.Parameters.AddRange(aspParams)

                    Using da As New SqlDataAdapter(cmd)
                        Dim dtProductCategory As New clsDtProductCategory
                        da.Fill(dtProductCategory)
                        GetDataTableLike = dtProductCategory
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otrace.Exception(ex)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE-for-strings filter with the caller-supplied sort.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtProductCategory
        Using otrace As New TraceObject
            Try
                Dim lstWheres As New List(Of String)
                Dim strSQL As String = "SELECT " _
                               & "[fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " _
                        & "FROM [ProductCategory]"

                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    If TypeOf sp.Value Is String Then
                        lstWheres.Add("[" & sp.ParameterName.Trim("@") & "] LIKE " & sp.ParameterName)
                    Else
                        lstWheres.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                    End If
                Next
                If lstWheres.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWheres.ToArray(), " AND ")
                End If

                ' The ORDER BY text has to come after any WHERE clause. When strOrderBy is Nothing
                ' or empty, "(SELECT NULL)" fills the clause, which SQL Server accepts as a
                ' constant, so the statement stays valid without asking for any particular order.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)

                    Using da As New SqlDataAdapter(cmd)
                        Dim dtProductCategory As New clsDtProductCategory
                        da.Fill(dtProductCategory)
                        GetDataTableLikeSort = dtProductCategory
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otrace.Exception(ex)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Fetches the row whose fldProductCategoryID equals the given value into a typed table.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldProductCategoryID As Long) As clsDtProductCategory
        Using otrace As New TraceObject
            Try
                Dim strSQL As String = "SELECT " _
                               & "[fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " _
                        & "FROM [ProductCategory] " _
                        & "WHERE [fldProductCategoryID] = @fldProductCategoryID"

                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the .NET value, so a Long is sent as
                    ' bigint.
                    cmd.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)

                    Using da As New SqlDataAdapter(cmd)
                        Dim dtProductCategory As New clsDtProductCategory
                        ' An ID with no row, for example 0 if no such key exists, returns an empty
                        ' table rather than Nothing or an exception.
                        da.Fill(dtProductCategory)
                        GetDataTable = dtProductCategory
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otrace.Exception(ex)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Single-ID lookup with an ORDER BY clause. The ParamArray overload of the same name takes a
    ''' different argument list, so overload resolution picks this one when a Long is passed as the
    ''' last argument.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldProductCategoryID As Long) As clsDtProductCategory
        Using otrace As New TraceObject
            Try
                ' The sort is added after the fixed WHERE. An empty strOrderBy again becomes
                ' "(SELECT NULL)".
                Dim strSQL As String = "SELECT " _
                               & "[fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " _
                        & "FROM [ProductCategory] " _
                        & "WHERE [fldProductCategoryID] = @fldProductCategoryID" _
                        & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)

                    Using da As New SqlDataAdapter(cmd)
                        Dim dtProductCategory As New clsDtProductCategory
                        da.Fill(dtProductCategory)
                        GetDataTableSort = dtProductCategory
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otrace.Exception(ex)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '-------------------------------------------------------------------------
    ' GetDataSet()
    '-------------------------------------------------------------------------
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsProductCategory
        Using otrace As New TraceObject
            Try
                ' No WHERE clause: every ProductCategory row is loaded into the typed dataset.
                Dim strSQL As String = "SELECT " _
                               & "[fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " _
                        & "FROM [ProductCategory]"

                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60

                    Using da As New SqlDataAdapter(cmd)
                        Dim dsProductCategory As New clsDsProductCategory
                        ' The table name tells Fill which DataTable in the dataset receives the
                        ' rows. If the typed dataset already defines a "ProductCategory" table,
                        ' that table is filled; otherwise Fill creates one with this name.
                        da.Fill(dsProductCategory, "ProductCategory")
                        GetDataSet = dsProductCategory
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otrace.Exception(ex)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsProductCategory
        Using otrace As New TraceObject
            Try
                ' Unfiltered read of the whole table, sorted by strOrderBy, or in server order
                ' when strOrderBy is empty.
                Dim strSQL As String = "SELECT " _
                               & "[fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " _
                        & "FROM [ProductCategory]" _
                        & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Same connection, transaction and timeout handling as the DataTable methods. Only
                ' the Fill target differs.
                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60

                    Using da As New SqlDataAdapter(cmd)
                        Dim dsProductCategory As New clsDsProductCategory
                        da.Fill(dsProductCategory, "ProductCategory")
                        GetDataSetSort = dsProductCategory
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otrace.Exception(ex)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '-------------------------------------------------------------------------
    ' GetDataSet(array of strings to find records, [SqlConnection], [SqlTransaction])
    '-------------------------------------------------------------------------
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsProductCategory
        ' Equality filter built from parameter names, returned as a dataset. For example,
        ' @ProductID = 7 reads only the rows whose [ProductID] is 7.
        Using otrace As New TraceObject
            Try
                Dim lstWheres As New List(Of String)
                Dim strSQL As String = "SELECT " _
                               & "[fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " _
                        & "FROM [ProductCategory]"

                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Every parameter, whatever its value type, becomes an '=' condition here. Use
                    ' the Like variants when pattern matching on strings is wanted.
                    lstWheres.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                Next
                If lstWheres.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWheres.ToArray(), " AND ")
                End If

                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)

                    Using da As New SqlDataAdapter(cmd)
                        Dim dsProductCategory As New clsDsProductCategory
                        ' Rows go into the dataset's "ProductCategory" table, just as in the
                        ' unfiltered GetDataSet, so callers read the result the same way whichever
                        ' overload they use.
                        da.Fill(dsProductCategory, "ProductCategory")
                        GetDataSet = dsProductCategory
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otrace.Exception(ex)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '-------------------------------------------------------------------------
    ' GetDataSetSort(strOrderBy, array of strings to find records, [SqlConnection], [SqlTransaction])
    '-------------------------------------------------------------------------
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsProductCategory
        Using otrace As New TraceObject
            Try
                Dim lstWheres As New List(Of String)
                Dim strSQL As String = "SELECT " _
                               & "[fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " _
                        & "FROM [ProductCategory]"

                ' Equality filter plus caller sort; the resulting statement has the shape SELECT …
                ' WHERE a AND b ORDER BY strOrderBy.
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    lstWheres.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                Next
                If lstWheres.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWheres.ToArray(), " AND ")
                End If
                ' Appended after the WHERE clause, so strOrderBy must be a valid ORDER
                ' BY list.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)

                    Using da As New SqlDataAdapter(cmd)
                        Dim dsProductCategory As New clsDsProductCategory
                        da.Fill(dsProductCategory, "ProductCategory")
                        GetDataSetSort = dsProductCategory
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otrace.Exception(ex)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '-------------------------------------------------------------------------
    ' GetDataSetLike(array of strings to find records, [SqlConnection], [SqlTransaction])
    '-------------------------------------------------------------------------
    Friend Shared Function GetDataSetLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsProductCategory
        ' LIKE-for-strings filter returned as a dataset, with no sort.
        Using otrace As New TraceObject
            Try
                Dim lstWheres As New List(Of String)
                Dim strSQL As String = "SELECT " _
                               & "[fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " _
                        & "FROM [ProductCategory]"

                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' With two string parameters, say @fldProductCategoryDescription = "%Drink%"
                    ' and @ProductCategoryDescription = "A%", a row must match both patterns,
                    ' because the conditions are joined with AND.
                    If TypeOf sp.Value Is String Then
                        lstWheres.Add("[" & sp.ParameterName.Trim("@") & "] LIKE " & sp.ParameterName)
                    Else
                        lstWheres.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                    End If
                Next
                If lstWheres.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWheres.ToArray(), " AND ")
                End If

                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)

                    Using da As New SqlDataAdapter(cmd)
                        Dim dsProductCategory As New clsDsProductCategory
                        da.Fill(dsProductCategory, "ProductCategory")
                        GetDataSetLike = dsProductCategory
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otrace.Exception(ex)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '-------------------------------------------------------------------------
    ' GetDataSetLikeSort(strOrderBy, array of strings to find records, [SqlConnection], [SqlTransaction])
    '-------------------------------------------------------------------------
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsProductCategory
        ' The most general read: LIKE for strings, '=' for everything else, and an optional sort,
        ' returned as a dataset.
        Using otrace As New TraceObject
            Try
                Dim lstWheres As New List(Of String)
                Dim strSQL As String = "SELECT " _
                               & "[fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " _
                        & "FROM [ProductCategory]"

                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' The value's runtime type, not the column's type, decides the operator. A
                    ' number passed as a string, such as "12", is compared with LIKE.
                    If TypeOf sp.Value Is String Then
                        lstWheres.Add("[" & sp.ParameterName.Trim("@") & "] LIKE " & sp.ParameterName)
                    Else
                        lstWheres.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                    End If
                Next
                If lstWheres.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWheres.ToArray(), " AND ")
                End If
                ' Must follow the WHERE clause.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)

                    Using da As New SqlDataAdapter(cmd)
                        Dim dsProductCategory As New clsDsProductCategory
                        da.Fill(dsProductCategory, "ProductCategory")
                        GetDataSetLikeSort = dsProductCategory
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otrace.Exception(ex)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '-------------------------------------------------------------------------
    ' GetDataSet(lngfldProductCategoryID, [SqlConnection], [SqlTransaction])
    '-------------------------------------------------------------------------
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldProductCategoryID As Long) As clsDsProductCategory
        ' Single-ID lookup returned as a dataset. It runs the same query as GetDataTable with the
        ' same ID, only wrapped in a dataset.
        Using otrace As New TraceObject
            Try
                Dim strSQL As String = "SELECT " _
                               & "[fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " _
                        & "FROM [ProductCategory] " _
                        & "WHERE [fldProductCategoryID] = @fldProductCategoryID"

                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60

                    ' The Long key is sent as a bigint parameter, not concatenated into the SQL
                    ' text.
                    cmd.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)

                    Using da As New SqlDataAdapter(cmd)
                        Dim dsProductCategory As New clsDsProductCategory
                        da.Fill(dsProductCategory, "ProductCategory")
                        GetDataSet = dsProductCategory
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otrace.Exception(ex)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a whole dataset even though at most the rows for one ID are expected. Callers read
    ''' the row from its "ProductCategory" table and must check for zero rows.
    ''' </summary>
    Friend Shared Function GetRecord(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldProductCategoryID As Long) As clsDsProductCategory
        Using otrace As New TraceObject
            Try
                Dim strSQL As String = "SELECT " _
                               & "[fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " _
                        & "FROM [ProductCategory] " _
                        & "WHERE [fldProductCategoryID] = @fldProductCategoryID"

                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)

                    Using da As New SqlDataAdapter(cmd)
                        Dim dsProductCategory As New clsDsProductCategory
                        ' When no row has this ID, the dataset's table is left empty and no
                        ' exception is raised.
                        da.Fill(dsProductCategory, "ProductCategory")
                        GetRecord = dsProductCategory
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otrace.Exception(ex)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                ' The message names GetRecord, which sets these errors apart from the GetDataSet
                ' family when they turn up in traces or logs.
                Throw New ApplicationException("clsDbProductCategory.GetRecord: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
