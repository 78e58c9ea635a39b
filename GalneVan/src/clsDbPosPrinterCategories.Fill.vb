Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPrinterCategories

#Region " Fill methods "

    ' Get all the records from table PosPrinterCategories into the dataset provided
    ' No filter or sort is applied
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        ' Loads every row with no filter or order. Each call opens its own connection from
        ' g_strConnectionString and disposes it before returning.
        Using tr = New TraceObject()
            Try
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                ' Create ADO.NET objects
                Using cnMain As New SqlConnection(g_strConnectionString)
                    ' Because the connection is already open, the adapter leaves it open and the
                    ' Using block closes it. Given a closed connection, Fill would open and close
                    ' it itself.
                    cnMain.Open()
                    ' Fill adds rows to the dataset's PosPrinterCategories table, creating it if
                    ' absent. Rows from earlier calls stay; matching rows are merged only when
                    ' that table has a primary key, otherwise they are appended again.
                    Using cmdSelect As New SqlCommand(strSQL, cnMain)
                        ' 60 seconds replaces the SqlCommand default of 30.
                        cmdSelect.CommandTimeout = 60
                        ' Open the data adapter
                        Using daAdapter As New SqlDataAdapter(cmdSelect)
                            ' Fill the dsDataSet
                            daAdapter.Fill(dsDataSet, "PosPrinterCategories")
                        End Using
                    End Using
                    ' Dispose at End Using also closes the connection when Fill throws; this Close
                    ' runs only on success.
                    cnMain.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException is logged and rethrown unchanged rather than wrapped, so
                ' callers still see an abort and not an ApplicationException.
                tr.Exception(ex)
                Throw

            Catch ex As Exception
                tr.Exception(ex)
                ' Every other failure becomes an ApplicationException with the original kept as
                ' InnerException. All overloads in this class use the same "Fill" text, so the
                ' stack trace, not the message, tells them apart.
                Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Get all the records from table PosPrinterCategories into the dataset provided
    ' the result set will be ordered as specified
    ' No filter is applied
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        ' Same as the unfiltered Fill, with the rows returned in the order given by strOrderBy.
        Using tr = New TraceObject()
            Try
                ' strOrderBy is appended verbatim, so it must be a complete ORDER BY list such as
                ' "[PosPrinterID], [CategoryID]".
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create ADO.NET objects
                Using cnMain As New SqlConnection(g_strConnectionString)
                    cnMain.Open()
                    Using cmdSelect As New SqlCommand(strSQL, cnMain)
                        cmdSelect.CommandTimeout = 60
                        ' Open the data adapter
                        Using daAdapter As New SqlDataAdapter(cmdSelect)
                            ' Fill the dsDataSet
                            daAdapter.Fill(dsDataSet, "PosPrinterCategories")
                        End Using
                    End Using
                    cnMain.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw

            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Get all the records from table PosPrinterCategories into the dataset provided
    ' the dataset will be filtered based on the critera provided
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        ' Exact-match filter: each parameter becomes one "[column] = @column" test, and all must
        ' hold.
        Using tr = New TraceObject()
            Try
                Dim strSQL As String
                Dim param As SqlParameter

                ' Create ADO.NET objects
                Dim colParamFields As New List(Of String)


                ' Form the SQL SELECT statement by appending
                ' each item in the aspParameters array together
                ' (this allows any number of Criteria to be provided)
                strSQL = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                ' Build the criteria list
                For Each param In aspParams
                    ' The name must start with '@' because the same string is the placeholder in
                    ' the WHERE text; without it the clause would compare the column with itself.
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' The parameter name doubles as the column name, so "@CategoryID" yields
                    ' "[CategoryID] = @CategoryID"; a name that is not a column of
                    ' PosPrinterCategories makes SQL Server reject the query. Trim strips '@' from
                    ' both ends of the name.
                    colParamFields.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next

                ' Add the criteria to the SELECT SQL statement
                If colParamFields.Count > 0 Then
                    ' Criteria are joined with AND, so a row must match every parameter: two
                    ' parameters give "WHERE [PosPrinterID] = @PosPrinterID AND [CategoryID] =
                    ' @CategoryID". With no parameters the WHERE is left out and every row is
                    ' loaded.
                    strSQL &= " WHERE " & Join(colParamFields.ToArray, " AND ")
                End If

                Using cnMain As New SqlConnection(g_strConnectionString)
                    cnMain.Open()
                    ' The caller's parameter objects are attached to this command below. A
                    ' SqlParameter can belong to only one parameter collection at a time.
                    Using cmdSelect As New SqlCommand(strSQL, cnMain)
                        cmdSelect.CommandTimeout = 60
                        ' Add the parameter to the SELECT Statement
                        cmdSelect.Parameters.AddRange(aspParams)

                        ' Open the data adapter
                        Using daAdapter As New SqlDataAdapter(cmdSelect)

                            ' Fill the dsDataSet
                            daAdapter.Fill(dsDataSet, "PosPrinterCategories")
                        End Using
                    End Using
                    cnMain.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw

            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Get all the records from table PosPrinterCategories into the dataset provided
    ' the dataset will be filtered based on the critera provided
    ' the result set will be ordered as specified
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        ' Exact-match filter as in Fill, followed by the ORDER BY from strOrderBy.
        Using tr = New TraceObject()
            Try
                Dim strSQL As String
                Dim param As SqlParameter

                ' Create ADO.NET objects
                Dim colParamFields As New List(Of String)


                ' Form the SQL SELECT statement by appending
                ' each item in the aspParameters array together
                ' (this allows any number of Criteria to be provided)
                strSQL = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                ' Build the criteria list
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    colParamFields.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next

                ' Add the criteria to the SELECT SQL statement
                If colParamFields.Count > 0 Then
                    ' The WHERE must come before the ORDER BY appended below, or the statement is
                    ' invalid.
                    strSQL &= " WHERE " & Join(colParamFields.ToArray, " AND ")
                End If

                ' strOrderBy is appended as given after the WHERE, so it must be text SQL Server
                ' accepts after ORDER BY, such as "[CategoryID] DESC".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cnMain As New SqlConnection(g_strConnectionString)
                    cnMain.Open()
                    Using cmdSelect As New SqlCommand(strSQL, cnMain)
                        cmdSelect.CommandTimeout = 60
                        ' Add the parameter to the SELECT Statement
                        cmdSelect.Parameters.AddRange(aspParams)

                        ' Open the data adapter
                        Using daAdapter As New SqlDataAdapter(cmdSelect)

                            ' Fill the dsDataSet
                            daAdapter.Fill(dsDataSet, "PosPrinterCategories")
                        End Using
                    End Using
                    cnMain.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw

            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Get all the records from table PosPrinterCategories into the dataset provided
    ' the dataset will be filtered based on the critera provided
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        ' Pattern filter: String parameters are compared with LIKE and all other values with =,
        ' all joined with AND.
        Using tr = New TraceObject()
            Try
                Dim strSQL As String
                Dim param As SqlParameter

                ' Create ADO.NET objects
                Dim colParamFields As New List(Of String)


                ' Form the SQL SELECT statement by appending
                ' each item in the aspParameters array together
                ' (this allows any number of Criteria to be provided)
                strSQL = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                ' Build the criteria list
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' Only values that are Strings get LIKE; any other type, including Guid and
                    ' DBNull, falls to the equality branch.
                    If TypeOf param.Value Is String Then
                        ' LIKE adds no wildcards, so the caller must put % or _ into the value:
                        ' "A%" matches anything starting with A, while a value with no wildcard
                        ' behaves like an equality test.
                        colParamFields.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        ' Under SQL Server's default ANSI_NULLS setting "= NULL" matches no rows,
                        ' so a DBNull value here returns nothing rather than the rows whose column
                        ' is null.
                        colParamFields.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next

                ' Add the criteria to the SELECT SQL statement
                If colParamFields.Count > 0 Then
                    ' With no parameters this returns every row, the same as the unfiltered Fill.
                    strSQL &= " WHERE " & Join(colParamFields.ToArray, " AND ")
                End If

                Using cnMain As New SqlConnection(g_strConnectionString)
                    cnMain.Open()
                    Using cmdSelect As New SqlCommand(strSQL, cnMain)
                        cmdSelect.CommandTimeout = 60
                        ' Add the parameter to the SELECT Statement
                        cmdSelect.Parameters.AddRange(aspParams)

                        ' Open the data adapter
                        Using daAdapter As New SqlDataAdapter(cmdSelect)

                            ' Fill the dsDataSet
                            daAdapter.Fill(dsDataSet, "PosPrinterCategories")
                        End Using
                    End Using
                    cnMain.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw

            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Get all the records from table PosPrinterCategories into the dataset provided
    ' the dataset will be filtered based on the critera provided
    ' the result set will be ordered as specified
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        ' Pattern filter as in FillLike, with the rows ordered by strOrderBy.
        Using tr = New TraceObject()
            Try
                Dim strSQL As String
                Dim param As SqlParameter

                ' Create ADO.NET objects
                Dim colParamFields As New List(Of String)


                ' Form the SQL SELECT statement by appending
                ' each item in the aspParameters array together
                ' (this allows any number of Criteria to be provided)
                strSQL = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                ' Build the criteria list
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    If TypeOf param.Value Is String Then
                        colParamFields.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        colParamFields.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next

                ' Add the criteria to the SELECT SQL statement
                If colParamFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(colParamFields.ToArray, " AND ")
                End If

                ' Added after the WHERE so the ordering applies to the filtered rows.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cnMain As New SqlConnection(g_strConnectionString)
                    cnMain.Open()
                    Using cmdSelect As New SqlCommand(strSQL, cnMain)
                        cmdSelect.CommandTimeout = 60
                        ' Add the parameter to the SELECT Statement
                        cmdSelect.Parameters.AddRange(aspParams)

                        ' Open the data adapter
                        Using daAdapter As New SqlDataAdapter(cmdSelect)

                            ' Fill the dsDataSet
                            daAdapter.Fill(dsDataSet, "PosPrinterCategories")
                        End Using
                    End Using
                    cnMain.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw

            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Get a record from table PosPrinterCategories into the dataset provided
    ' the dataset will be filtered based on the columns that make up the primary key (if there is one)
    ' (or all columns if there is no primary key) and the values provided
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidPosPrinterCategoryID As Guid)
        ' Looks up rows by PosPrinterCategoryID only; the SQL text is fixed and only the value is
        ' sent as a parameter.
        Using tr = New TraceObject()
            Try
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"

                ' Create ADO.NET objects
                Using cnMain As New SqlConnection(g_strConnectionString)
                    cnMain.Open()
                    Using cmdSelect As New SqlCommand(strSQL, cnMain)
                        cmdSelect.CommandTimeout = 60
                        ' AddWithValue infers uniqueidentifier from the Guid type; the name must
                        ' match the @PosPrinterCategoryID placeholder in strSQL.
                        cmdSelect.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                        ' Open the data adapter
                        Using daAdapter As New SqlDataAdapter(cmdSelect)
                            ' Fill the dsDataSet
                            daAdapter.Fill(dsDataSet, "PosPrinterCategories")
                        End Using
                    End Using
                    cnMain.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw

            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Get a record from table PosPrinterCategories into the dataset provided
    ' the dataset will be filtered based on the columns that make up the primary key (if there is one)
    ' (or all columns if there is no primary key) and the values provided
    ' The result set will be sorted as specified
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidPosPrinterCategoryID As Guid)
        ' ID lookup as above with strOrderBy appended; the order only matters if more than one row
        ' shares the ID.
        Using tr = New TraceObject()
            Try
                ' strOrderBy must be valid after ORDER BY.
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create ADO.NET objects
                Using cnMain As New SqlConnection(g_strConnectionString)
                    cnMain.Open()
                    Using cmdSelect As New SqlCommand(strSQL, cnMain)
                        cmdSelect.CommandTimeout = 60
                        cmdSelect.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                        ' Open the data adapter
                        Using daAdapter As New SqlDataAdapter(cmdSelect)
                            ' Fill the dsDataSet
                            daAdapter.Fill(dsDataSet, "PosPrinterCategories")
                        End Using
                    End Using
                    cnMain.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw

            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Get all the records from table PosPrinterCategories into the dataset provided
    ' No filter or sort is applied
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        ' Runs on the caller's connection, which is never opened, closed or disposed here. If it
        ' is closed, Fill opens it and closes it again; if it is open, it stays open.
        Using tr = New TraceObject()
            Try
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                ' Create ADO.NET objects
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' Open the data adapter
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        ' Fill the dsDataSet
                        daAdapter.Fill(dsDataSet, "PosPrinterCategories")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw

            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Get all the records from table PosPrinterCategories into the dataset provided
    ' the result set will be ordered as specified
    ' No filter is applied
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        ' Unfiltered, ordered load on the caller's connection; strOrderBy is appended as given.
        Using tr = New TraceObject()
            Try
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create ADO.NET objects
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' Open the data adapter
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        ' Fill the dsDataSet
                        daAdapter.Fill(dsDataSet, "PosPrinterCategories")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw

            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Get all the records from table PosPrinterCategories into the dataset provided
    ' the dataset will be filtered based on the critera provided
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Exact-match filter on the caller's connection; the WHERE text is built the same way as
        ' in the overload that opens its own connection.
        Using tr = New TraceObject()
            Try
                Dim strSQL As String
                Dim param As SqlParameter

                ' Create ADO.NET objects
                Dim colParamFields As New List(Of String)


                ' Form the SQL SELECT statement by appending
                ' each item in the aspParameters array together
                ' (this allows any number of Criteria to be provided)
                strSQL = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                ' Build the criteria list
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    colParamFields.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next

                ' Add the criteria to the SELECT SQL statement
                If colParamFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(colParamFields.ToArray, " AND ")
                End If

                ' Create ADO.NET objects
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' Add the parameter to the SELECT Statement
                    cmdSelect.Parameters.AddRange(aspParams)

                    ' Open the data adapter
                    Using daAdapter As New SqlDataAdapter(cmdSelect)

                        ' Fill the dsDataSet
                        daAdapter.Fill(dsDataSet, "PosPrinterCategories")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw

            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Get all the records from table PosPrinterCategories into the dataset provided
    ' the dataset will be filtered based on the critera provided
    ' the result set will be ordered as specified
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Exact-match filter plus ORDER BY on the caller's connection.
        Using tr = New TraceObject()
            Try
                Dim strSQL As String
                Dim param As SqlParameter

                ' Create ADO.NET objects
                Dim colParamFields As New List(Of String)


                ' Form the SQL SELECT statement by appending
                ' each item in the aspParameters array together
                ' (this allows any number of Criteria to be provided)
                strSQL = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                ' Build the criteria list
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    colParamFields.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next

                ' Add the criteria to the SELECT SQL statement
                If colParamFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(colParamFields.ToArray, " AND ")
                End If

                ' Must follow the WHERE.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create ADO.NET objects
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' Add the parameter to the SELECT Statement
                    cmdSelect.Parameters.AddRange(aspParams)

                    ' Open the data adapter
                    Using daAdapter As New SqlDataAdapter(cmdSelect)

                        ' Fill the dsDataSet
                        daAdapter.Fill(dsDataSet, "PosPrinterCategories")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw

            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Get all the records from table PosPrinterCategories into the dataset provided
    ' the dataset will be filtered based on the critera provided
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Pattern filter on the caller's connection: String values use LIKE and the rest use =.
        Using tr = New TraceObject()
            Try
                Dim strSQL As String
                Dim param As SqlParameter

                ' Create ADO.NET objects
                Dim colParamFields As New List(Of String)


                ' Form the SQL SELECT statement by appending
                ' each item in the aspParameters array together
                ' (this allows any number of Criteria to be provided)
                strSQL = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                ' Build the criteria list
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' The choice between LIKE and = depends on the runtime type of Value, not on
                    ' SqlDbType, so a String value set on a non-character parameter still gets
                    ' LIKE.
                    If TypeOf param.Value Is String Then
                        colParamFields.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        colParamFields.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next

                ' Add the criteria to the SELECT SQL statement
                If colParamFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(colParamFields.ToArray, " AND ")
                End If

                ' Create ADO.NET objects
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' Add the parameter to the SELECT Statement
                    cmdSelect.Parameters.AddRange(aspParams)

                    ' Open the data adapter
                    Using daAdapter As New SqlDataAdapter(cmdSelect)

                        ' Fill the dsDataSet
                        daAdapter.Fill(dsDataSet, "PosPrinterCategories")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw

            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Get all the records from table PosPrinterCategories into the dataset provided
    ' the dataset will be filtered based on the critera provided
    ' the result set will be ordered as specified
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Pattern filter plus ORDER BY on the caller's connection.
        Using tr = New TraceObject()
            Try
                Dim strSQL As String
                Dim param As SqlParameter

                ' Create ADO.NET objects
                Dim colParamFields As New List(Of String)


                ' Form the SQL SELECT statement by appending
                ' each item in the aspParameters array together
                ' (this allows any number of Criteria to be provided)
                strSQL = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                ' Build the criteria list
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    If TypeOf param.Value Is String Then
                        colParamFields.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        colParamFields.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next

                ' Add the criteria to the SELECT SQL statement
                If colParamFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(colParamFields.ToArray, " AND ")
                End If

                ' strOrderBy goes after the WHERE so the ordering applies to the filtered rows.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create ADO.NET objects
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' Add the parameter to the SELECT Statement
                    cmdSelect.Parameters.AddRange(aspParams)

                    ' Open the data adapter
                    Using daAdapter As New SqlDataAdapter(cmdSelect)

                        ' Fill the dsDataSet
                        daAdapter.Fill(dsDataSet, "PosPrinterCategories")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw

            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Get a record from table PosPrinterCategories into the dataset provided
    ' the dataset will be filtered based on the columns that make up the primary key (if there is one)
    ' (or all columns if there is no primary key) and the values provided
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal guidPosPrinterCategoryID As Guid)
        ' ID lookup on the caller's connection; the connection's open or closed state is the same
        ' after the call as before.
        Using tr = New TraceObject()
            Try
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"

                ' Create ADO.NET objects
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' The Guid maps to uniqueidentifier; the placeholder name must match the one
                    ' in strSQL.
                    cmdSelect.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                    ' Open the data adapter
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        ' Fill the dsDataSet
                        daAdapter.Fill(dsDataSet, "PosPrinterCategories")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw

            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Get a record from table PosPrinterCategories into the dataset provided
    ' the dataset will be filtered based on the columns that make up the primary key (if there is one)
    ' (or all columns if there is no primary key) and the values provided
    ' The result set will be sorted as specified
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidPosPrinterCategoryID As Guid)
        ' ID lookup with ORDER BY on the caller's connection; strOrderBy must be valid after ORDER
        ' BY.
        Using tr = New TraceObject()
            Try
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create ADO.NET objects
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                    ' Open the data adapter
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        ' Fill the dsDataSet
                        daAdapter.Fill(dsDataSet, "PosPrinterCategories")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ' The abort is rethrown as it is, so it is not turned into an
                ' ApplicationException.
                tr.Exception(ex)
                Throw

            Catch ex As Exception
                tr.Exception(ex)
                ' The original exception stays available as InnerException; the message text is
                ' the same as in every other overload.
                Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)

            End Try
        End Using
    End Sub


#End Region

End Class
