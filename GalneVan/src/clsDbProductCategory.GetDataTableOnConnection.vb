#Region " Imports "

Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient
Imports Valtatia
Imports System.Collections.Generic

#End Region

Partial Public NotInheritable Class clsDbProductCategory

    ''' <summary>
    ''' Get a ProductCategory record
    ''' </summary>
    ''' <param name="scConnection">Database connection to execute query against</param>
    ''' <param name="lngfldProductCategoryID">This is the PK of ProductCategory Table.</param>
    ''' <exception cref="ApplicationException">Thrown if any error occurs while retrieving data from the database.  The original exception is contained as the InnerException.</exception>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal lngfldProductCategoryID As Long) As clsDrProductCategory

        ' The trace object lives for the whole call, so the logging in both Catch blocks runs
        ' before the exception leaves the method.
        Using trcLogTrace As New TraceObject

            Dim drDataRow As clsDrProductCategory = Nothing

            Try

                Const strsql As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " & _
            "FROM [ProductCategory] WHERE [fldProductCategoryID] = @fldProductCategoryID"

                Using cmCommand As New SqlCommand(strsql, scConnection)

                    ' Queries that run longer than 60 seconds raise SqlException, which is wrapped
                    ' as ApplicationException below.
                    cmCommand.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the Long argument, so the value is
                    ' sent as bigint.
                    cmCommand.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)

                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Using dtDataTable As New clsDtProductCategory

                            ' Fill opens the connection if it is closed and closes it again
                            ' afterwards. A connection that is already open is left open, so the
                            ' caller controls the connection state.
                            daAdapter.Fill(dtDataTable)

                            ' Only the first row is taken. When no row has this ID, the function
                            ' returns Nothing, so callers must check for Nothing before using the
                            ' result.
                            If dtDataTable.Rows.Count > 0 Then drDataRow = dtDataTable.Rows(0)

                        End Using

                    End Using

                End Using

            Catch threadEx As System.Threading.ThreadAbortException

                ' ThreadAbortException is caught before the general handler so it is logged and
                ' rethrown unchanged rather than wrapped. The runtime raises a thread abort again
                ' at the end of any catch block, so wrapping it would not stop the abort.
                trcLogTrace.Exception(threadEx)
                Throw

            Catch ex As Exception

                trcLogTrace.Exception(ex)
                ' Every other failure, including timeouts, SQL errors and a closed or Nothing
                ' connection, is logged and then rethrown as ApplicationException. The original
                ' exception is kept as InnerException, and its message is appended to the method
                ' name.
                Throw New ApplicationException("clsDbProductCategory.GetDataRow: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)

            End Try

            Return drDataRow

        End Using

    End Function

    ''' <summary>
    ''' Get all ProductCategory records
    ''' </summary>
    ''' <param name="scConnection">Database connection to execute query against</param>
    ''' <exception cref="ApplicationException">Thrown if any error occurs while retrieving data from the database.  The original exception is contained as the InnerException.</exception>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtProductCategory

        Using trcLogTrace As New TraceObject

            Try

                Const strsql As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " & _
                "FROM [ProductCategory]"

                Using cmCommand As New SqlCommand(strsql, scConnection)

                    cmCommand.CommandTimeout = 60

                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim dtDataTable As New clsDtProductCategory
                        ' Fill opens a closed connection and closes it afterwards. An open
                        ' connection stays open. No rows gives an empty table, not Nothing.
                        daAdapter.Fill(dtDataTable)
                        ' The table is created outside any Using block so it survives the return.
                        ' Disposing it is left to the caller.
                        Return dtDataTable

                    End Using

                End Using

            Catch threadEx As System.Threading.ThreadAbortException

                trcLogTrace.Exception(threadEx)
                Throw

            Catch ex As Exception

                trcLogTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Get all ProductCategory records
    ''' </summary>
    ''' <param name="strOrderBy">List of field names to sort by</param>
    ''' <param name="scConnection">Database connection to execute query against</param>
    ''' <exception cref="ApplicationException">Thrown if any error occurs while retrieving data from the database.  The original exception is contained as the InnerException.</exception>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtProductCategory

        Using trcLogTrace As New TraceObject

            Try

                Const strsql As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " & _
                "FROM [ProductCategory]"

                ' strOrderBy is appended as SQL text, not as a parameter. It must be a valid ORDER
                ' BY list for the selected columns, such as "[ProductCategorySortOrder],
                ' [fldProductCategoryDescription]".
                Using cmCommand As New SqlCommand(strsql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy), scConnection)

                    cmCommand.CommandTimeout = 60

                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim dtDataTable As New clsDtProductCategory
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable

                    End Using

                End Using

            Catch threadEx As System.Threading.ThreadAbortException

                trcLogTrace.Exception(threadEx)
                Throw

            Catch ex As Exception

                trcLogTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Get ProductCategory records
    ''' </summary>
    ''' <param name="scConnection">Database connection to execute query against</param>
    ''' <param name="aspParams">List of SqlParameter objects to add to the query</param>
    ''' <exception cref="ApplicationException">Thrown if any error occurs while retrieving data from the database.  The original exception is contained as the InnerException.</exception>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtProductCategory

        Using trcLogTrace As New TraceObject

            Try

                Dim strsql As String

                Const strSelect As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " & _
                                            "FROM [ProductCategory]"

                Dim lstrWhere As New List(Of String)

                strsql = strSelect

                ' Each parameter name, minus its "@", must equal a column name of ProductCategory.
                ' For example, @fldProductCategoryActive becomes "[fldProductCategoryActive] =
                ' @fldProductCategoryActive". An empty parameter array adds no WHERE clause and
                ' returns every row. A Nothing ParameterName raises NullReferenceException, which
                ' is wrapped below.
                For Each spParam As SqlParameter In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' This exception is thrown inside the Try, so the general Catch below logs
                        ' it and wraps it again. Callers receive an ApplicationException whose
                        ' InnerException carries this message.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)

                Next

                ' Conditions are joined with AND, so a row must match every parameter. With
                ' @fldProductCategoryActive and @fldProductCategoryGroup, the query ends "WHERE
                ' [fldProductCategoryActive] = @fldProductCategoryActive AND
                ' [fldProductCategoryGroup] = @fldProductCategoryGroup".
                If lstrWhere.Count > 0 Then strsql &= " WHERE " & String.Join(" AND ", lstrWhere.ToArray)

                Using cmCommand As New SqlCommand(strsql, scConnection)

                    cmCommand.CommandTimeout = 60

                    ' This runs after the WHERE text is built from the same names, so every
                    ' placeholder in the SQL has a matching parameter. A SqlParameter can belong
                    ' to only one command's collection, so a parameter instance already added to
                    ' another command raises ArgumentException here.
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim dtDataTable As New clsDtProductCategory
                        ' If no row matches every condition, the table returned is empty rather
                        ' than Nothing.
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable

                    End Using

                End Using

            Catch threadEx As System.Threading.ThreadAbortException

                trcLogTrace.Exception(threadEx)
                Throw

            Catch ex As Exception

                trcLogTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Get ProductCategory records
    ''' </summary>
    ''' <param name="strOrderBy">List of field names to sort by</param>
    ''' <param name="scConnection">Database connection to execute query against</param>
    ''' <param name="aspParams">List of SqlParameter objects to add to the query</param>
    ''' <exception cref="ApplicationException">Thrown if any error occurs while retrieving data from the database.  The original exception is contained as the InnerException.</exception>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtProductCategory

        Using trcLogTrace As New TraceObject

            Try

                Dim strsql As String

                Const strSelect As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " & _
                                            "FROM [ProductCategory]"

                Dim lstrWhere As New List(Of String)

                strsql = strSelect

                For Each spParam As SqlParameter In aspParams

                    ' A missing "@" stops the query before it runs. The outer Catch wraps this
                    ' exception a second time.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Each parameter becomes an equality test on the column whose name is the
                    ' parameter name without "@".
                    lstrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)

                Next

                If lstrWhere.Count > 0 Then strsql &= " WHERE " & String.Join(" AND ", lstrWhere.ToArray)

                ' The ORDER BY is appended after the optional WHERE clause because SQL requires
                ' that order. strOrderBy is inserted as text, so it must be a valid sort list.
                ' Empty or Nothing gives a syntax error that is wrapped below.
                strsql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strsql, scConnection)

                    cmCommand.CommandTimeout = 60

                    ' The placeholders in the SQL come from these same parameter names, so every
                    ' one of them is supplied. A parameter already held by another command's
                    ' collection raises ArgumentException.
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim dtDataTable As New clsDtProductCategory
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable

                    End Using

                End Using

            Catch threadEx As System.Threading.ThreadAbortException

                trcLogTrace.Exception(threadEx)
                Throw

            Catch ex As Exception

                trcLogTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Get ProductCategory records
    ''' </summary>
    ''' <param name="scConnection">Database connection to execute query against</param>
    ''' <param name="aspParams">List of SqlParameter objects to add to the query</param>
    ''' <exception cref="ApplicationException">Thrown if any error occurs while retrieving data from the database.  The original exception is contained as the InnerException.</exception>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtProductCategory

        Using trcLogTrace As New TraceObject

            Try

                Dim strsql As String

                Const strSelect As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " & _
                                            "FROM [ProductCategory]"

                Dim lstrWhere As New List(Of String)

                strsql = strSelect

                For Each spParam As SqlParameter In aspParams

                    ' Names must start with "@" to line up with the placeholders. The thrown
                    ' exception is wrapped by the Catch below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values are compared with LIKE, so the caller puts any % or _
                    ' wildcards in the value itself. For example, "Dr%" on
                    ' @fldProductCategoryDescription gives "[fldProductCategoryDescription] LIKE
                    ' @fldProductCategoryDescription". Every other value type, including DBNull,
                    ' is compared with "=". Under ANSI_NULLS ON, "= NULL" matches no row.
                    If TypeOf spParam.Value Is String Then
                        ' The column name is the parameter name with "@" removed, so it must match
                        ' a column exactly.
                        lstrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        lstrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If

                Next

                If lstrWhere.Count > 0 Then strsql &= " WHERE " & String.Join(" AND ", lstrWhere.ToArray)

                Using cmCommand As New SqlCommand(strsql, scConnection)

                    cmCommand.CommandTimeout = 60

                    cmCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim dtDataTable As New clsDtProductCategory
                        ' If no row matches all the conditions, the returned table is empty.
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable

                    End Using

                End Using

            Catch threadEx As System.Threading.ThreadAbortException

                trcLogTrace.Exception(threadEx)
                Throw

            Catch ex As Exception

                trcLogTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Get ProductCategory records
    ''' </summary>
    ''' <param name="strOrderBy">List of field names to sort by</param>
    ''' <param name="scConnection">Database connection to execute query against</param>
    ''' <param name="aspParams">List of SqlParameter objects to add to the query</param>
    ''' <exception cref="ApplicationException">Thrown if any error occurs while retrieving data from the database.  The original exception is contained as the InnerException.</exception>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtProductCategory

        Using trcLogTrace As New TraceObject

            Try

                Dim strsql As String

                Const strSelect As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " & _
                                            "FROM [ProductCategory]"

                Dim lstrWhere As New List(Of String)

                strsql = strSelect

                For Each spParam As SqlParameter In aspParams

                    ' Names without "@" are rejected before any SQL is sent. The exception reaches
                    ' the caller as InnerException.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values are compared with LIKE, so any % or _ wildcards come from the
                    ' value the caller supplies. Non-string values, including DBNull, are compared
                    ' with "=", and "= NULL" matches no row under ANSI_NULLS ON.
                    If TypeOf spParam.Value Is String Then
                        lstrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        lstrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If

                Next

                If lstrWhere.Count > 0 Then strsql &= " WHERE " & String.Join(" AND ", lstrWhere.ToArray)

                ' The ORDER BY must follow the WHERE clause. strOrderBy is inserted verbatim and
                ' must be valid sort-list text, or the server raises an error that is wrapped
                ' below.
                strsql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strsql, scConnection)

                    cmCommand.CommandTimeout = 60

                    cmCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim dtDataTable As New clsDtProductCategory
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable

                    End Using

                End Using

            Catch threadEx As System.Threading.ThreadAbortException

                trcLogTrace.Exception(threadEx)
                Throw

            Catch ex As Exception

                trcLogTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Get ProductCategory records
    ''' </summary>
    ''' <param name="scConnection">Database connection to execute query against</param>
    ''' <param name="lngfldProductCategoryID">This is the PK of ProductCategory Table.</param>
    ''' <exception cref="ApplicationException">Thrown if any error occurs while retrieving data from the database.  The original exception is contained as the InnerException.</exception>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal lngfldProductCategoryID As Long) As clsDtProductCategory

        Using trcLogTrace As New TraceObject

            Try

                Const strsql As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " & _
                "FROM [ProductCategory] WHERE [fldProductCategoryID] = @fldProductCategoryID"

                Using cmCommand As New SqlCommand(strsql, scConnection)

                    cmCommand.CommandTimeout = 60

                    ' When the ID is not found, this returns an empty table. GetDataRow returns
                    ' Nothing in that case.
                    cmCommand.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)

                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim dtDataTable As New clsDtProductCategory
                        daAdapter.Fill(dtDataTable)
                        ' The table is not disposed here; the caller owns it after return.
                        Return dtDataTable

                    End Using

                End Using

            Catch threadEx As System.Threading.ThreadAbortException

                trcLogTrace.Exception(threadEx)
                Throw

            Catch ex As Exception

                trcLogTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Get ProductCategory records
    ''' </summary>
    ''' <param name="strOrderBy">List of field names to sort by</param>
    ''' <param name="scConnection">Database connection to execute query against</param>
    ''' <param name="lngfldProductCategoryID">This is the PK of ProductCategory Table.</param>
    ''' <exception cref="ApplicationException">Thrown if any error occurs while retrieving data from the database.  The original exception is contained as the InnerException.</exception>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldProductCategoryID As Long) As clsDtProductCategory

        Using trcLogTrace As New TraceObject

            Try

                Const strsql As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " & _
                "FROM [ProductCategory] WHERE [fldProductCategoryID] = @fldProductCategoryID"

                ' The sort text is appended after the WHERE clause, so it must be a valid ORDER BY
                ' list even though the filter is on a single ID.
                Using cmCommand As New SqlCommand(strsql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy), scConnection)

                    cmCommand.CommandTimeout = 60

                    cmCommand.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)

                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim dtDataTable As New clsDtProductCategory
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable

                    End Using

                End Using

            Catch threadEx As System.Threading.ThreadAbortException

                trcLogTrace.Exception(threadEx)
                Throw

            Catch ex As Exception

                trcLogTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Get all ProductCategory records
    ''' </summary>
    ''' <param name="scConnection">Database connection to execute query against</param>
    ''' <exception cref="ApplicationException">Thrown if any error occurs while retrieving data from the database.  The original exception is contained as the InnerException.</exception>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsProductCategory

        Using trcLogTrace As New TraceObject

            Try

                Const strsql As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " & _
                "FROM [ProductCategory]"

                Using cmCommand As New SqlCommand(strsql, scConnection)

                    cmCommand.CommandTimeout = 60

                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim dsProductCategory As New clsDsProductCategory
                        ' Rows are loaded into the data set table named "ProductCategory". If no
                        ' table of that name exists, Fill creates one, so code that reads the
                        ' result must look it up by this name.
                        daAdapter.Fill(dsProductCategory, "ProductCategory")
                        Return dsProductCategory

                    End Using

                End Using

            Catch threadEx As System.Threading.ThreadAbortException

                trcLogTrace.Exception(threadEx)
                Throw

            Catch ex As Exception

                trcLogTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Get all ProductCategory records
    ''' </summary>
    ''' <param name="strOrderBy">List of field names to sort by</param>
    ''' <param name="scConnection">Database connection to execute query against</param>
    ''' <exception cref="ApplicationException">Thrown if any error occurs while retrieving data from the database.  The original exception is contained as the InnerException.</exception>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsProductCategory

        Using trcLogTrace As New TraceObject

            Try

                Const strsql As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " & _
                "FROM [ProductCategory]"

                ' strOrderBy is appended as SQL text and must name valid columns.
                Using cmCommand As New SqlCommand(strsql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy), scConnection)

                    cmCommand.CommandTimeout = 60

                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim dsProductCategory As New clsDsProductCategory
                        ' Rows go into the table named "ProductCategory". Fill adds that table if
                        ' the data set lacks it.
                        daAdapter.Fill(dsProductCategory, "ProductCategory")
                        Return dsProductCategory

                    End Using

                End Using

            Catch threadEx As System.Threading.ThreadAbortException

                trcLogTrace.Exception(threadEx)
                Throw

            Catch ex As Exception

                trcLogTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Get ProductCategory records
    ''' </summary>
    ''' <param name="scConnection">Database connection to execute query against</param>
    ''' <param name="aspParams">List of SqlParameter objects to add to the query</param>
    ''' <exception cref="ApplicationException">Thrown if any error occurs while retrieving data from the database.  The original exception is contained as the InnerException.</exception>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductCategory

        Using trcLogTrace As New TraceObject

            Try

                Dim strsql As String

                Const strSelect As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " & _
                                            "FROM [ProductCategory]"

                Dim lstrWhere As New List(Of String)

                strsql = strSelect

                For Each spParam As SqlParameter In aspParams

                    ' A name without "@" would not match the placeholder in the SQL. The
                    ' ApplicationException thrown here is caught below and wrapped again.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Parameter names minus "@" must equal column names. All conditions are
                    ' combined with AND below, so a row must match every one.
                    lstrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)

                Next

                If lstrWhere.Count > 0 Then strsql &= " WHERE " & String.Join(" AND ", lstrWhere.ToArray)

                Using cmCommand As New SqlCommand(strsql, scConnection)

                    cmCommand.CommandTimeout = 60

                    cmCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim dsProductCategory As New clsDsProductCategory
                        ' Rows are loaded into the data set table named "ProductCategory", which
                        ' Fill creates if it is missing. An empty parameter array returns every
                        ' row.
                        daAdapter.Fill(dsProductCategory, "ProductCategory")
                        Return dsProductCategory

                    End Using

                End Using

            Catch threadEx As System.Threading.ThreadAbortException

                trcLogTrace.Exception(threadEx)
                Throw

            Catch ex As Exception

                trcLogTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Get ProductCategory records
    ''' </summary>
    ''' <param name="strOrderBy">List of field names to sort by</param>
    ''' <param name="scConnection">Database connection to execute query against</param>
    ''' <param name="aspParams">List of SqlParameter objects to add to the query</param>
    ''' <exception cref="ApplicationException">Thrown if any error occurs while retrieving data from the database.  The original exception is contained as the InnerException.</exception>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductCategory

        Using trcLogTrace As New TraceObject

            Try

                Dim strsql As String

                Const strSelect As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " & _
                                            "FROM [ProductCategory]"

                Dim lstrWhere As New List(Of String)

                strsql = strSelect

                For Each spParam As SqlParameter In aspParams

                    ' Names without "@" are rejected before the query runs. The resulting
                    ' exception is wrapped below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Each parameter becomes "[column] = @column". The column name is the
                    ' parameter name with its "@" removed, so it must match a real column.
                    lstrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)

                Next

                If lstrWhere.Count > 0 Then strsql &= " WHERE " & String.Join(" AND ", lstrWhere.ToArray)

                ' The ORDER BY comes after the WHERE clause. strOrderBy is inserted verbatim as
                ' SQL and must be a valid sort list.
                strsql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strsql, scConnection)

                    cmCommand.CommandTimeout = 60

                    cmCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim dsProductCategory As New clsDsProductCategory
                        ' Rows are loaded under the table name "ProductCategory"; readers of the
                        ' data set must use that name.
                        daAdapter.Fill(dsProductCategory, "ProductCategory")
                        Return dsProductCategory

                    End Using

                End Using

            Catch threadEx As System.Threading.ThreadAbortException

                trcLogTrace.Exception(threadEx)
                Throw

            Catch ex As Exception

                trcLogTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Get ProductCategory records
    ''' </summary>
    ''' <param name="scConnection">Database connection to execute query against</param>
    ''' <param name="aspParams">List of SqlParameter objects to add to the query</param>
    ''' <exception cref="ApplicationException">Thrown if any error occurs while retrieving data from the database.  The original exception is contained as the InnerException.</exception>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductCategory

        Using trcLogTrace As New TraceObject

            Try

                Dim strsql As String

                Const strSelect As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " & _
                                            "FROM [ProductCategory]"

                Dim lstrWhere As New List(Of String)

                strsql = strSelect

                For Each spParam As SqlParameter In aspParams

                    ' Names without "@" are rejected before the query runs, and the exception is
                    ' wrapped again below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values are compared with LIKE, so wildcards come from the caller's
                    ' value. All other types, including DBNull, use "=", which never matches NULL
                    ' under ANSI_NULLS ON.
                    If TypeOf spParam.Value Is String Then
                        lstrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        lstrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If

                Next

                If lstrWhere.Count > 0 Then strsql &= " WHERE " & String.Join(" AND ", lstrWhere.ToArray)

                Using cmCommand As New SqlCommand(strsql, scConnection)

                    cmCommand.CommandTimeout = 60

                    cmCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim dsProductCategory As New clsDsProductCategory
                        ' The filtered rows land in the data set table named "ProductCategory". An
                        ' empty parameter array returns every row.
                        daAdapter.Fill(dsProductCategory, "ProductCategory")
                        Return dsProductCategory

                    End Using

                End Using

            Catch threadEx As System.Threading.ThreadAbortException

                trcLogTrace.Exception(threadEx)
                Throw

            Catch ex As Exception

                trcLogTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)

            End Try

        End Using

    End Function

End Class
