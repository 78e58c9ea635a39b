' Reads rows of the PosSpecialProducts table into the typed row, table and data set classes
' clsDrPosSpecialProducts, clsDtPosSpecialProducts and clsDsPosSpecialProducts, and every query
' selects the same four columns. Filtered variants turn each supplied SqlParameter into a WHERE
' condition. The column name is the parameter name without its '@', and the conditions are joined
' with AND; the Like variants compare string values with LIKE. Sort variants append
' caller-supplied ORDER BY text only after IsValidOrderByClause accepts it. Each query method
' gives any exception to a trace object, rethrows thread aborts unchanged, and wraps every other
' error, including its own validation errors, in an ApplicationException that names the method and
' the table.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosSpecialProducts


    ''' <summary>
    ''' Guards every ORDER BY that is built from caller text, because that text is concatenated into
    ''' the SQL rather than passed as a parameter. It accepts one or more comma-separated column
    ''' references. Each may carry one "qualifier." prefix and square brackets, and each may be
    ''' followed by ASC or DESC in any letter case.
    ''' </summary>
    Private Shared Function IsValidOrderByClause(ByVal strOrderBy As String) As Boolean
        ' For example, "[SpecialProductQuantity] DESC, SpecialProductID" matches, while text
        ' containing a semicolon, parenthesis or quote fails. An empty or all-whitespace string
        ' fails because at least one word is required. A Nothing argument makes Regex.IsMatch
        ' throw, and callers then wrap that error like any other.
        Return Regex.IsMatch(strOrderBy, "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Returns the first row whose columns equal all the given parameter values, or Nothing when no
    ''' row matches. With no parameters, it returns the first row of the whole table. There is no
    ''' ORDER BY, so when several rows match, the server decides which one comes first.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosSpecialProducts
        Using oTrace As New modPerformance.TraceObject
            Dim drDataRow As clsDrPosSpecialProducts = Nothing
            Try
                ' Collects one "[Column] = @Column" condition per parameter. For example,
                ' @SpecialProductSpecialID with a value produces "[SpecialProductSpecialID] =
                ' @SpecialProductSpecialID".
                Dim lstParams As New List(Of String)
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts]"
                For Each spParam As SqlParameter In aspParams
                    ' The column name is derived from the parameter name, so a name without '@' is
                    ' rejected. This check sits inside the Try, so the caller receives it wrapped
                    ' in the generic retrieval error.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim removes '@' from both ends of the name. The remaining text must be an
                    ' existing column, or the server rejects the query.
                    lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Without this check, an empty parameter list would produce a dangling " WHERE ".
                If lstParams.Count > 0 Then
                    strSql &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    ' Timeout in seconds, which doubles the library default of 30 for each query
                    ' in this class.
                    cmdCommand.CommandTimeout = 60
                    ' The caller's SqlParameter objects are attached to this command. The library
                    ' refuses a parameter that already belongs to another command's collection, so
                    ' callers should pass fresh parameter objects on each call.
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Using dtDataTable As New clsDtPosSpecialProducts
                            ' Fill opens the connection if it is closed and closes it again
                            ' afterwards. A connection that was already open is left open.
                            daAdapter.Fill(dtDataTable)
                            ' The row is cast to the typed row class and returned after its
                            ' table's Using block ends. It still belongs to that disposed table.
                            If dtDataTable.Rows.Count > 0 Then drDataRow = DirectCast(dtDataTable.Rows(0), clsDrPosSpecialProducts)
                        End Using
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Thread aborts are only traced and rethrown as they are, so they never get
                ' wrapped into an ApplicationException.
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                ' The original exception is kept as InnerException, and its message is appended,
                ' so the server's error text reaches the caller.
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataRow: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            ' Nothing when Fill returned no rows.
            Return drDataRow
        End Using
    End Function

    ''' <summary>
    ''' Like GetDataRow with parameters, except that string-valued parameters are compared with
    ''' LIKE. The caller puts any wildcards in the value itself, so "ABC%" matches product codes
    ''' starting with ABC.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosSpecialProducts
        Using oTrace As New modPerformance.TraceObject
            Dim drDataRow As clsDrPosSpecialProducts = Nothing
            Try
                Dim lstParams As New List(Of String)
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The operator is chosen from the runtime type of Value. A Nothing or DBNull
                    ' value is not a String, so it gets "=".
                    If TypeOf spParam.Value Is String Then
                        ' For example, @SpecialProductProductCode = "12%" becomes
                        ' "[SpecialProductProductCode] LIKE @SpecialProductProductCode".
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then
                    strSql &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Using dtDataTable As New clsDtPosSpecialProducts
                            daAdapter.Fill(dtDataTable)
                            ' Only the first matching row is kept, even when the pattern matches
                            ' many.
                            If dtDataTable.Rows.Count > 0 Then drDataRow = DirectCast(dtDataTable.Rows(0), clsDrPosSpecialProducts)
                        End Using
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataRow: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            Return drDataRow
        End Using
    End Function

    ''' <summary>
    ''' Looks up a single row by its SpecialProductID. It returns Nothing when no row has that
    ''' value.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal guidSpecialProductID As Guid) As clsDrPosSpecialProducts
        Using oTrace As New modPerformance.TraceObject
            Dim drDataRow As clsDrPosSpecialProducts = Nothing
            Try
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts] " & _
                        "WHERE [SpecialProductID] = @SpecialProductID"
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Guid argument. The parameter name
                    ' must match the placeholder in strSql.
                    cmdCommand.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Using dtDataTable As New clsDtPosSpecialProducts
                            daAdapter.Fill(dtDataTable)
                            ' At most one row is taken, so a duplicated ID would still yield just
                            ' the first row returned.
                            If dtDataTable.Rows.Count > 0 Then drDataRow = DirectCast(dtDataTable.Rows(0), clsDrPosSpecialProducts)
                        End Using
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataRow: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            Return drDataRow
        End Using
    End Function

    ''' <summary>
    ''' Returns every row of the table. The caller owns the returned table and is responsible for
    ''' it.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPosSpecialProducts
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts]"
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        ' Not wrapped in Using, unlike in GetDataRow, because the table itself is
                        ' the result. Returning from inside the Using blocks still disposes the
                        ' command and adapter.
                        Dim dtDataTable As New clsDtPosSpecialProducts
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows sorted by caller text, for example "SpecialProductQuantity DESC".
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtPosSpecialProducts
        Using oTrace As New modPerformance.TraceObject
            Try
                ' Validation runs before any SQL is built, so a rejected sort never reaches the
                ' server. The message includes the offending text.
                If Not IsValidOrderByClause(strOrderBy) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                ' ORDER BY follows FROM directly because this variant has no WHERE clause.
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts] ORDER BY " & strOrderBy
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dtDataTable As New clsDtPosSpecialProducts
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every row whose columns equal all the given parameter values. With no parameters,
    ''' this gives the same result as the unfiltered GetDataTable.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecialProducts
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim lstParams As New List(Of String)
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstParams.Count > 0 Then
                    strSql &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' Each parameter's value is bound here, while the SQL text holds only the
                    ' parameter names built in the loop above.
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dtDataTable As New clsDtPosSpecialProducts
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecialProducts
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim lstParams As New List(Of String)
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstParams.Count > 0 Then
                    strSql &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                ' The sort is checked only after the parameter loop. A bad parameter name is
                ' therefore reported before a bad sort expression.
                If Not IsValidOrderByClause(strOrderBy) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                ' Appended after the optional WHERE because SQL requires ORDER BY to come last.
                strSql &= " ORDER BY " & strOrderBy
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dtDataTable As New clsDtPosSpecialProducts
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows matching the parameters, using LIKE for string values and "=" for every
    ''' other value. A string value without wildcards behaves like an exact match under LIKE.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecialProducts
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim lstParams As New List(Of String)
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Only the type of Value decides the operator. A numeric quantity passed as
                    ' text would be compared with LIKE.
                    If TypeOf spParam.Value Is String Then
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then
                    strSql &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dtDataTable As New clsDtPosSpecialProducts
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same filter as GetDataTableLike, followed by a validated ORDER BY that is appended after the
    ''' WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecialProducts
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim lstParams As New List(Of String)
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then
                    strSql &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                ' Validated after the filter is built but before the command exists, so nothing is
                ' sent to the server on failure.
                If Not IsValidOrderByClause(strOrderBy) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                strSql &= " ORDER BY " & strOrderBy
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dtDataTable As New clsDtPosSpecialProducts
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the rows whose SpecialProductID equals the given Guid as a table rather than a
    ''' single row. The table is empty when there is no match.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal guidSpecialProductID As Guid) As clsDtPosSpecialProducts
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts] " & _
                        "WHERE [SpecialProductID] = @SpecialProductID"
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' The fixed placeholder means this overload needs no name checks or WHERE
                    ' assembly.
                    cmdCommand.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dtDataTable As New clsDtPosSpecialProducts
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' ID lookup with a validated sort. The ORDER BY text is concatenated after the fixed WHERE
    ''' clause, so the trailing space after the placeholder is required.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidSpecialProductID As Guid) As clsDtPosSpecialProducts
        Using oTrace As New modPerformance.TraceObject
            Try
                ' Checked before the SQL string is assembled, as in the unfiltered sort variant.
                If Not IsValidOrderByClause(strOrderBy) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts] " & _
                        "WHERE [SpecialProductID] = @SpecialProductID " & _
                        "ORDER BY " & strOrderBy
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dtDataTable As New clsDtPosSpecialProducts
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole table into a new typed data set and returns it to the caller.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPosSpecialProducts
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts]"
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosSpecialProducts
                        ' Rows go into the data set table named "PosSpecialProducts", and the
                        ' adapter adds that table if the data set lacks it.
                        daAdapter.Fill(dsDataSet, "PosSpecialProducts")
                        Return dsDataSet
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Data set counterpart of GetDataTableSort, with the same validation of the sort text.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsPosSpecialProducts
        Using oTrace As New modPerformance.TraceObject
            Try
                If Not IsValidOrderByClause(strOrderBy) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts] ORDER BY " & strOrderBy
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosSpecialProducts
                        ' The sort order is the order in which rows are added to the data set
                        ' table.
                        daAdapter.Fill(dsDataSet, "PosSpecialProducts")
                        Return dsDataSet
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Data set counterpart of the parameter-filtered GetDataTable. Each parameter becomes an
    ''' equality condition, and the conditions are joined with AND.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim lstParams As New List(Of String)
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstParams.Count > 0 Then
                    strSql &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosSpecialProducts
                        ' As in GetDataSet, the named table receives the filtered rows. With no
                        ' parameters, it receives all rows.
                        daAdapter.Fill(dsDataSet, "PosSpecialProducts")
                        Return dsDataSet
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function


End Class
