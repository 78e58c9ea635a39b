Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosTillCountDenominations

    ''' <summary>
    ''' Returns a data table of all records matching theSQL filter
    ''' </summary>
    ''' <param name="aspParams"></param>
    ''' <returns>Strongly typed dataset Or "Nothing" If something goes wrong</returns>
    ''' <remarks>Filter parameters must Not be empty And use "@" to prefix names.</remarks>
    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtPosTillCountDenominations
        ' Purpose   : Returns a data table of all records matching the SQL filter
        ' Inputs    : DB Parameter Name/Value pairs
        ' Outputs: - passed by reference:  None
        '          - function return value: strongly typed dataset or "Nothing" if something goes wrong
        ' Notes     : - Use Drop-down selection to choose from the command options in the Code Colleciton Transaction Procedure
        '           : - saved as 'procTransactionGetDataTable'
        '           : - Filter parameters must not be empty and use "@" to prefix names
        '============================================================================================================

        Using trace As New modPerformance.TraceObject()
            ' This builds a WHERE clause from the parameters, using LIKE for string values and =
            ' for all others, and fills a new typed table that belongs to the caller.
            Dim dt As clsDtPosTillCountDenominations
            Try

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 1. Initialise variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Declare variables
                ' Issue: language of strFilter for SQL tables may be different from other classses. replaced "And end "=" with "like" using Find/Replace
                Dim strSelectSQL As String                                  ' Optional: the Full SQL Select Statement For this transaction. Having this makes debugging easier. If Not, simply use the SQL Code in the cmd object below instead of this variable.
                Dim lstFilters As New List(Of String)                       ' List of filters, that will be converted to a comma separated string. These are always constructed automatically using the passed Parameter array (aspParams).
                Dim strFilter As String                                     ' SQL Filter string that is used for the SELECT WHERE clause. This is always constructed automatically using the passed Parameter array (aspParams).

                ' Set default Parameter values
                strSelectSQL = "SELECT" & _
                                    " [DenominationID], [Name], [Value], [SortIndex] " & _
                                " FROM [PosTillCountDenominations]"

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 2. Set passed variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Construct Filters for SQL
                For Each sp As SqlParameter In aspParams
                    ' Only the leading '@' is checked. The column name is the parameter name with
                    ' every leading and trailing '@' trimmed, so "@Name" filters on [Name], and
                    ' the name must match a column of PosTillCountDenominations or the server
                    ' rejects the query. A Nothing element in aspParams fails here with a
                    ' NullReferenceException. Both failures are raised inside the Try, so the
                    ' caller receives them wrapped by the general Catch below.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Only a value whose runtime type is String is compared with LIKE, so the
                    ' caller supplies any wildcards. "@Name" = "5%" matches names starting with 5.
                    ' "5" with no wildcard matches only that text, except where it contains _, %
                    ' or [, which LIKE treats as pattern characters. Numbers, dates, DBNull.Value
                    ' and Nothing all take the = branch.
                    If TypeOf sp.Value Is String Then
                        lstFilters.Add("[" + sp.ParameterName.Trim("@"c) + "] LIKE " + sp.ParameterName)
                    Else
                        lstFilters.Add("[" + sp.ParameterName.Trim("@"c) + "] = " + sp.ParameterName)
                    End If
                Next
                ' With no parameters the list stays empty, strFilter stays Nothing and the & below
                ' appends nothing, so the call returns every row instead of failing. Several
                ' parameters are joined with AND. Example: @Name = "5%" and @Value = 5D give "
                ' WHERE [Name] LIKE @Name AND [Value] = @Value".
                If lstFilters.Count > 0 Then
                    strFilter = " WHERE " + Join(lstFilters.ToArray, " AND ")
                End If

                ' Add filter to select statement
                strSelectSQL = strSelectSQL & strFilter

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 3. Connect to database and create a datatable from the resulting data
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Loads a datatable from the database
                Using Cn As New SqlConnection(g_strConnectionString)
                    ' Each call opens its own connection, and the Using disposes it on every path,
                    ' even when Fill throws. The Close below runs only on success. All input
                    ' checks finish before this Open, so invalid input never opens a connection.
                    Cn.Open()
                    Using Cmd As New SqlCommand(strSelectSQL, Cn)
                        ' The timeout is 60 seconds, twice SqlCommand's 30-second default. On
                        ' expiry a SqlException is raised and wrapped below like any other
                        ' failure.
                        Cmd.CommandTimeout = 60
                        ' add parameters
                        Cmd.Parameters.AddRange(aspParams) ' use passed Params
                        Using da As New SqlDataAdapter(Cmd)
                            ' dt is assigned only here, once the connection is open and the
                            ' command built. Any earlier failure throws instead of returning, and
                            ' no matching rows gives an empty table.
                            dt = New clsDtPosTillCountDenominations()      ' Get the datatable structure from the strongly typed dataset (allows adding columns internal to the dataset, some of which may not exist in the actual table)
                            da.Fill(dt)      ' Fill the datatable (with actual presentation fields as defined)
                        End Using
                    End Using
                    Cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' This Catch must stay ahead of the general one, which would otherwise catch the
                ' abort and wrap it. Here the abort is logged and rethrown unchanged, keeping its
                ' stack.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Every other failure, including the '@' check above, is logged and rethrown as an
                ' ApplicationException with the original as InnerException. Callers therefore see
                ' ApplicationException rather than SqlException, and Nothing is never returned.
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " + ex.Message, ex)
            End Try

            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            '// Return datatable
            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            Return dt   ' return datatable
        End Using   ' End of perf trace for function call

    End Function

    ''' <summary>
    ''' Returns a data table of all records matching theSQL filter sorted as specified.
    ''' </summary>
    ''' <param name="strOrderBy">Fields to sort by.</param>
    ''' <param name="aspParams">Filter Parameters</param>
    ''' <returns>clsDtPosTillCountDenominations or Nothing</returns>
    ''' <remarks>Filter parameters must not be empty and use "@" to prefix names.</remarks>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPosTillCountDenominations
        ' Purpose   : Returns a data table of all records matching the SQL filter
        ' Inputs    : DB Parameter Name/Value pairs
        ' Outputs: - passed by reference:  None
        '          - function return value: strongly typed dataset or "Nothing" if something goes wrong
        ' Notes     : - Use Drop-down selection to choose from the command options in the Code Colleciton Transaction Procedure
        '           : - saved as 'procTransactionGetDataTableSort'
        '           : - Filter parameters must not be empty and use "@" to prefix names
        '============================================================================================================

        Using trace As New modPerformance.TraceObject()
            ' This follows the same filter rules as GetDataTableLike and adds a sort, which is
            ' required and validated by CheckOrderBy.
            Dim dt As clsDtPosTillCountDenominations
            Try

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 1. Initialise variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Declare variables
                ' Issue: language of strFilter for SQL tables may be different from other classses. replaced "And end "=" with "like" using Find/Replace
                Dim strSelectSQL As String                                  ' Optional: the Full SQL Select Statement For this transaction. Having this makes debugging easier. If Not, simply use the SQL Code In the cmd object below instead of this variable.
                Dim lstFilters As New List(Of String)                       ' List of filters, that will be converted to a comma separated string. These are always constructed automatically using the passed Parameter array (aspParams).
                Dim strFilter As String                                     ' SQL Filter string that is used for the SELECT WHERE clause. This is always constructed automatically using the passed Parameter array (aspParams).

                ' Set default Parameter values
                strSelectSQL = "SELECT" & _
                                " [DenominationID], [Name], [Value], [SortIndex] " & _
                                " FROM [PosTillCountDenominations]"

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 2. Set passed variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Construct Filters for SQL
                For Each sp As SqlParameter In aspParams
                    ' The same '@' rule as in GetDataTableLike applies: the trimmed name becomes
                    ' the column name.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    If TypeOf sp.Value Is String Then
                        ' String values use LIKE, as in GetDataTableLike, so any wildcards come
                        ' from the caller.
                        lstFilters.Add("[" + sp.ParameterName.Trim("@"c) + "] LIKE " + sp.ParameterName)
                    Else
                        lstFilters.Add("[" + sp.ParameterName.Trim("@"c) + "] = " + sp.ParameterName)
                    End If
                Next
                If lstFilters.Count > 0 Then
                    strFilter = " WHERE " + Join(lstFilters.ToArray, " AND ")
                End If

                ' Add Filter to Select Statement
                strSelectSQL = strSelectSQL & strFilter
                ' The sort is appended after the filter. A bad or empty sort list throws here,
                ' before the connection is opened, and is wrapped by the general Catch.
                strSelectSQL = strSelectSQL & " ORDER BY " & CheckOrderBy(strOrderBy)

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 3. Connect to database and create a DataTable from the resulting data
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Loads a datatable from the database
                Using Cn As New SqlConnection(g_strConnectionString)
                    Cn.Open()
                    Using Cmd As New SqlCommand(strSelectSQL, Cn)
                        Cmd.CommandTimeout = 60
                        ' add parameters
                        Cmd.Parameters.AddRange(aspParams) ' use passed Params
                        Using da As New SqlDataAdapter(Cmd)
                            dt = New clsDtPosTillCountDenominations()      ' Get the datatable structure from the strongly typed dataset (allows adding columns internal to the dataset, some of which may not exist in the actual table)
                            da.Fill(dt)      ' Fill the datatable (with actual presentation fields as defined)
                        End Using
                    End Using
                    Cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " + ex.Message, ex)
            End Try

            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            '// Return datatable
            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            Return dt   ' return datatable
        End Using   ' End of perf trace for function call

    End Function

    ''' <summary>
    ''' Returns a data table for the selected record
    ''' </summary>
    ''' <param name="intDenominationID">int: Primary Key Integer Value for Table</param>
    ''' <returns>Strongly typed dataset or "Nothing" if something goes wrong</returns>
    Friend Shared Function GetDataTable(intDenominationID As Integer) As clsDtPosTillCountDenominations
        ' Purpose   : Returns a data table for the selected record
        ' Inputs    : Primary Key Values
        ' Outputs: - passed by reference:  None
        '          - function return value: strongly typed dataset or "Nothing" if something goes wrong
        ' Notes     : - Use Drop-down selection to choose from the command options in the Code Colleciton Transaction Procedure
        '           : - saved as 'procTransactionGetDataTableByPrimaryKey'
        '============================================================================================================

        Using trace As New modPerformance.TraceObject()
            ' This returns the rows whose DenominationID equals the key. No match gives an empty
            ' table, not Nothing, and failures always throw.
            Dim dt As clsDtPosTillCountDenominations
            Try

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 1. Initialise variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Declare variables
                Dim strSelectSQL As String
                ' Set default Parameter values
                strSelectSQL = "SELECT" & _
                                    " [DenominationID], [Name], [Value], [SortIndex] " & _
                                " FROM [PosTillCountDenominations]" & _
                                " WHERE" & _
                                    " [DenominationID] = @DenominationID"


                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 2. Set passed variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Nothing to set

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 3. Connect to database and create a datatable from the resulting data
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Loads a datatable from the database
                Using Cn As New SqlConnection(g_strConnectionString)
                    Cn.Open()
                    Using Cmd As New SqlCommand(strSelectSQL, Cn)
                        Cmd.CommandTimeout = 60
                        ' add parameters
                        Cmd.Parameters.AddWithValue("@DenominationID", intDenominationID)
                        Using da As New SqlDataAdapter(Cmd)
                            dt = New clsDtPosTillCountDenominations()      ' Get the datatable structure from the strongly typed dataset (allows adding columns internal to the dataset, some of which may not exist in the actual table)
                            da.Fill(dt)      ' Fill the datatable (with actual presentation fields as defined)
                        End Using
                    End Using
                    Cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " + ex.Message, ex)
            End Try

            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            '// Return datatable
            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            Return dt   ' Return datatable
        End Using   ' End of perf trace for function call
    End Function


    ''' <summary>
    ''' Returns a strongly typed datatable sorted as specified
    ''' </summary>
    ''' <param name="strOrderBy">Order columns by names</param>
    ''' <param name="intDenominationID">int: Primary Key Integer Value for Table</param>
    ''' <returns cref="clsDtPosTillCountDenominations">Strongly typed datatable Or "Nothing" if something goes wrong</returns>
    ''' <remarks>Always use property names from object when listing order by columns</remarks>
    Friend Shared Function GetDataTableSort(strOrderBy As String,
     intDenominationID As Integer) As clsDtPosTillCountDenominations
        ' Purpose   : Returns a data table for the selected record
        ' Inputs    : Primary Key Values
        ' Outputs   : function return value: strongly typed dataset or "Nothing" if something goes wrong
        ' Notes     : - Use Drop-down selection to choose from the command options in the Code Colleciton Transaction Procedure
        '           : - saved as 'procTransactionGetDataTableByPrimaryKeySort'
        '============================================================================================================

        Using trace As New modPerformance.TraceObject()
            ' The key filter is fixed, so the sort only orders rows that share this
            ' DenominationID. The sort list is still required, and an empty one throws before the
            ' connection opens.
            Dim dt As clsDtPosTillCountDenominations
            Try

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 1. Initialise variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Declare variables
                Dim strSelectSQL As String
                ' Set default Parameter values
                strSelectSQL = "SELECT" & _
                                " [DenominationID], [Name], [Value], [SortIndex] " & _
                                " FROM [PosTillCountDenominations]" & _
                                " WHERE" & _
                                    " [DenominationID] = @DenominationID" & _
                                " ORDER BY " & CheckOrderBy(strOrderBy)

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 2. Set passed variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Nothing To set

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 3. Connect to database and create a datatable from the resulting data
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Loads a datatable from the database
                Using Cn As New SqlConnection(g_strConnectionString)
                    Cn.Open()
                    Using Cmd As New SqlCommand(strSelectSQL, Cn)
                        Cmd.CommandTimeout = 60
                        ' add parameters
                        Cmd.Parameters.AddWithValue("@DenominationID", intDenominationID)
                        Using da As New SqlDataAdapter(Cmd)
                            dt = New clsDtPosTillCountDenominations()      ' Get the datatable structure from the strongly typed dataset (allows adding columns internal to the dataset, some of which may not exist in the actual table)
                            da.Fill(dt)      ' Fill the datatable (with actual presentation fields as defined)
                        End Using
                    End Using
                    Cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " + ex.Message, ex)
            End Try

            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            '// Return datatable
            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            Return dt   ' Return datatable
        End Using   ' End of perf trace for function call
    End Function


    ''' <summary>
    ''' Returns a strongly typed dataset of all records
    ''' </summary>
    ''' <returns>Strongly typed dataset Or "Nothing" if something goes wrong</returns>
    Friend Shared Function GetDataSet() As clsDsPosTillCountDenominations
        ' Purpose   : Returns a strongly typed dataset of all records
        ' Created: 1/17/2018 12:52:46 PM
        ' Notes: - Use Drop-down selection to choose from the command options in the Code Colleciton Transaction Procedure
        '      : - saved as 'procTransactionGetDataSet'

        Using trace As New modPerformance.TraceObject()
            ' There is no filter and no parameters, so this returns every row of the table.
            Dim ds As clsDsPosTillCountDenominations
            Try

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 1. Initialise variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Declare variables
                Dim strSelectSQL As String
                ' Set default Parameter values
                strSelectSQL = "SELECT" & _
                                    " [DenominationID], [Name], [Value], [SortIndex] " & _
                                " FROM [PosTillCountDenominations]"

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 2. Set passed variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Nothing to set

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 3. Connect to database and create a datatable from the resulting data
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Loads a dataset from the database
                Using Cn As New SqlConnection(g_strConnectionString)
                    Cn.Open()
                    Using Cmd As New SqlCommand(strSelectSQL, Cn)
                        Cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(Cmd)
                            ds = New clsDsPosTillCountDenominations()      ' Get the datatable structure from the strongly typed dataset (allows adding columns internal to the dataset, some of which may not exist in the actual table)
                            ' Rows go into the dataset table named "PosTillCountDenominations". If
                            ' the typed dataset has no table of that name, Fill adds a new untyped
                            ' table instead, so this name must match the dataset's table.
                            da.Fill(ds, "PosTillCountDenominations")      ' Fill the datatable (with actual presentation fields as defined)
                        End Using
                    End Using
                    Cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " + ex.Message, ex)
            End Try

            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            '// Return dataset
            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            Return ds   ' Return Datatable
        End Using   ' End of perf trace for function call
    End Function


    ''' <summary>
    ''' Returns a Strongly typed dataset sorted as specified
    ''' </summary>
    ''' <param name="strOrderBy">String: comma separated list of Order By Columns and direction. (Column1 DESC, Column2, ...)</param>
    ''' <returns cref="clsDsPosTillCountDenominations">Strongly typed dataset sorted as specified. Or "Nothing if something goes wrong.</returns>
    Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsPosTillCountDenominations
        ' Purpose   : Returns a strongly typed dataset of all records sorted as specified
        ' Created: 1/17/2018 12:52:46 PM
        ' Notes: - Use Drop-down selection to choose from the command options in the Code Colleciton Transaction Procedure
        '      : - saved as 'procTransactionGetDataSetSort'

        Using trace As New modPerformance.TraceObject()
            ' This returns all rows in the given order. CheckOrderBy runs while the SQL text is
            ' built, so a bad sort throws before Open and is wrapped below.
            Dim ds As clsDsPosTillCountDenominations
            Try

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 1. Initialise variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Declare variables
                Dim strSelectSQL As String
                ' Set default Parameter values
                strSelectSQL = "SELECT" & _
                                    " [DenominationID], [Name], [Value], [SortIndex] " & _
                                " FROM [PosTillCountDenominations]" & _
                                " ORDER BY " & CheckOrderBy(strOrderBy)

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 2. Set passed variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Nothing to set

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 3. Connect to database and create a datatable from the resulting data
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Loads a dataset from the database
                Using Cn As New SqlConnection(g_strConnectionString)
                    Cn.Open()
                    Using Cmd As New SqlCommand(strSelectSQL, Cn)
                        Cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(Cmd)
                            ds = New clsDsPosTillCountDenominations()      ' Get the datatable structure from the strongly typed dataset (allows adding columns internal to the dataset, some of which may not exist in the actual table)
                            da.Fill(ds, "PosTillCountDenominations")      ' Fill the datatable (with actual presentation fields as defined)
                        End Using
                    End Using
                    Cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " + ex.Message, ex)
            End Try

            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            '// Return dataset
            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            Return ds   ' return datatable
        End Using   ' End of perf trace for function call
    End Function

    ''' <summary>
    ''' Returns a strongly typed dataset of all records matching the SQL filter
    ''' </summary>
    ''' <param name="aspParams"></param>
    ''' <returns>Strongly typed dataset Or "Nothing" if something goes wrong</returns>
    ''' <remarks>Filter parameters must Not be empty And use "@" to prefix names.</remarks>
    Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsPosTillCountDenominations
        ' Purpose   : Returns a strongly typed dataset of all records matching the SQL filter
        ' Inputs    : DB Parameter Name/Value pairs
        ' Outputs: - passed by reference:  None
        '          - function return value: strongly typed dataset or "Nothing" if something goes wrong
        ' Notes     : - Use Drop-down selection to choose from the command options in the Code Colleciton Transaction Procedure
        '           : - saved as 'procTransactionGetDataSet'
        '           : - Filter parameters must not be empty and use "@" to prefix names
        '============================================================================================================

        Using trace As New modPerformance.TraceObject()
            ' This uses the same rules as GetDataTableLike except that no value uses LIKE. The
            ' result is a typed dataset.
            Dim dst As clsDsPosTillCountDenominations
            Try

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 1. Initialise variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Declare variables
                Dim strSelectSQL As String                                  ' Optional: the Full SQL Select Statement For this transaction. Having this makes debugging easier. If Not, simply use the SQL Code in the cmd object below instead of this variable.
                Dim lstFilters As New List(Of String)                       ' List of filters, that will be converted to a comma separated string. These are always constructed automatically using the passed Parameter array (aspParams).
                Dim strFilter As String                                     ' SQL Filter string that is used for the SELECT WHERE clause. This is always constructed automatically using the passed Parameter array (aspParams).

                ' Set default Parameter values
                strSelectSQL = "SELECT" & _
                                    " [DenominationID], [Name], [Value], [SortIndex] " & _
                                " FROM [PosTillCountDenominations]"

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 2. Set passed variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Construct Filters for SQL
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Every value is compared with =, strings included, so "5%" matches only that
                    ' literal text. With no parameters every row is returned.
                    lstFilters.Add("[" + sp.ParameterName.Trim("@"c) + "] = " + sp.ParameterName)
                Next
                If lstFilters.Count > 0 Then
                    strFilter = " WHERE " + Join(lstFilters.ToArray, " AND ")
                End If

                ' Add Filter To SelectStatement
                strSelectSQL = strSelectSQL & strFilter

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 3. Connect to database and create a datatable from the resulting data
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Loads a datatable from the database
                Using Cn As New SqlConnection(g_strConnectionString)
                    Cn.Open()
                    Using Cmd As New SqlCommand(strSelectSQL, Cn)
                        Cmd.CommandTimeout = 60
                        ' add parameters
                        Cmd.Parameters.AddRange(aspParams) ' use passed Params
                        Using da As New SqlDataAdapter(Cmd)
                            dst = New clsDsPosTillCountDenominations()      ' Get the datatable structure from the strongly typed dataset (allows adding columns internal to the dataset, some of which may not exist in the actual table)
                            da.Fill(dst, "PosTillCountDenominations")      ' Fill the datatable (with actual presentation fields as defined)
                        End Using
                    End Using
                    Cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " + ex.Message, ex)
            End Try

            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            '// Return datatable
            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            Return dst   ' return datatable
        End Using   ' End of perf trace for function call

    End Function


    ''' <summary>
    ''' Returns a Strongly typed dataset of all records matching the SQL filter sorted as specified
    ''' </summary>
    ''' <param name="strOrderBy">String: comma separated list of Order By Columns and direction. (Column1 DESC, Column2, ...)</param>
    ''' <param name="aspParams">Filter parameters</param>
    ''' <returns>Strongly typed dataset Or "Nothing" if something goes wrong</returns>
    ''' <remarks>Filter parameters must Not be empty And use "@" to prefix names.</remarks>
    Friend Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPosTillCountDenominations
        ' Purpose   : Returns a strongly typed dataset of all records matching the SQL filter
        ' Inputs    : DB Parameter Name/Value pairs
        ' Outputs: - passed by reference:  None
        '          - function return value: strongly typed dataset or "Nothing" if something goes wrong
        ' Notes     : - Use Drop-down selection to choose from the command options in the Code Colleciton Transaction Procedure
        '           : - saved as 'procTransactionGetDataSetSort'
        '           : - Filter parameters must not be empty and use "@" to prefix names
        '============================================================================================================

        Using trace As New modPerformance.TraceObject()
            ' This is an exact-match filter like GetDataSet(aspParams), followed by a required,
            ' validated sort.
            Dim dst As clsDsPosTillCountDenominations
            Try

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 1. Initialise variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Declare variables
                Dim strSelectSQL As String                                  ' Optional: the Full SQL Select Statement for this transaction. Having this makes debugging easier. If not, simply use the SQL Code in the cmd object below instead of this variable.
                Dim lstFilters As New List(Of String)                       ' List of filters, that will be converted to a comma separated string. These are always constructed automatically using the passed Parameter array (aspParams).
                Dim strFilter As String                                     ' SQL Filter string that is used for the SELECT WHERE clause. This is always constructed automatically using the passed Parameter array (aspParams).

                ' Set default Parameter values
                strSelectSQL = "SELECT" & _
                                " [DenominationID], [Name], [Value], [SortIndex] " & _
                                " FROM [PosTillCountDenominations]"

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 2. Set passed variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Construct Filters for SQL
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Exact match for every value type. An empty parameter list gives an
                    ' unfiltered query, which is then sorted.
                    lstFilters.Add("[" + sp.ParameterName.Trim("@"c) + "] = " + sp.ParameterName)
                Next
                If lstFilters.Count > 0 Then
                    strFilter = " WHERE " + Join(lstFilters.ToArray, " AND ")
                End If

                ' Add Filter to SelectStatement
                strSelectSQL = strSelectSQL & strFilter
                ' ORDER BY must come after the WHERE. CheckOrderBy throws before any connection
                ' opens if the list is empty or names anything other than the four columns.
                strSelectSQL = strSelectSQL & " ORDER BY " & CheckOrderBy(strOrderBy)

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 3. Connect to database and create a datatable from the resulting data
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Loads a datatable from the database
                Using Cn As New SqlConnection(g_strConnectionString)
                    Cn.Open()
                    Using Cmd As New SqlCommand(strSelectSQL, Cn)
                        Cmd.CommandTimeout = 60
                        ' add parameters
                        Cmd.Parameters.AddRange(aspParams) ' use passed Params
                        Using da As New SqlDataAdapter(Cmd)
                            dst = New clsDsPosTillCountDenominations()      ' Get the datatable structure from the strongly typed dataset (allows adding columns internal to the dataset, some of which may not exist in the actual table)
                            da.Fill(dst, "PosTillCountDenominations")      ' Fill the datatable (with actual presentation fields as defined)
                        End Using
                    End Using
                    Cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " + ex.Message, ex)
            End Try

            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            '// Return datatable
            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            Return dst   ' return datatable
        End Using   ' End of perf trace for function call
    End Function


    ''' <summary>
    ''' Returns a strongly typed dataset of all records matching the SQL filter
    ''' </summary>
    ''' <param name="aspParams"></param>
    ''' <returns>Strongly typed dataset Or "Nothing" if something goes wrong</returns>
    ''' <remarks>Filter parameters must Not be empty And use "@" to prefix names.</remarks>
    Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsPosTillCountDenominations
        ' Purpose   : Returns a strongly typed dataset of all records matching the SQL filter
        ' Inputs    : DB Parameter Name/Value pairs
        ' Outputs: - passed by reference:  None
        '          - function return value: strongly typed dataset or "Nothing" if something goes wrong
        ' Notes     : - Use Drop-down selection to choose from the command options in the Code Colleciton Transaction Procedure
        '           : - saved as 'procTransactionGetDataSet'
        '           : - Filter parameters must not be empty and use "@" to prefix names
        '============================================================================================================

        Using trace As New modPerformance.TraceObject()
            ' This follows the same filter rules as GetDataTableLike, but the rows go into the
            ' dataset table named "PosTillCountDenominations".
            Dim dst As clsDsPosTillCountDenominations
            Try

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 1. Initialise variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Declare variables
                ' Issue: language of strFilter for SQL tables may be different from other classses. replaced "And end "=" with "like" using Find/Replace
                Dim strSelectSQL As String                                  ' Optional: the Full SQL Select Statement For this transaction. Having this makes debugging easier. If Not, simply use the SQL Code in the cmd object below instead of this variable.
                Dim lstFilters As New List(Of String)                       ' List of filters, that will be converted to a comma separated string. These are always constructed automatically using the passed Parameter array (aspParams).
                Dim strFilter As String                                     ' SQL Filter string that is used for the SELECT WHERE clause. This is always constructed automatically using the passed Parameter array (aspParams).

                ' Set default Parameter values
                strSelectSQL = "SELECT" & _
                                    " [DenominationID], [Name], [Value], [SortIndex] " & _
                                " FROM [PosTillCountDenominations]"

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 2. Set passed variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Construct Filters for SQL
                For Each sp As SqlParameter In aspParams
                    ' The trimmed parameter name becomes the column name, so it must match a
                    ' column of the table.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' String values use LIKE and all others use =. Wildcards come from the
                    ' caller's string.
                    If TypeOf sp.Value Is String Then
                        lstFilters.Add("[" + sp.ParameterName.Trim("@"c) + "] LIKE " + sp.ParameterName)
                    Else
                        lstFilters.Add("[" + sp.ParameterName.Trim("@"c) + "] = " + sp.ParameterName)
                    End If
                Next

                If lstFilters.Count > 0 Then
                    strFilter = " WHERE " + Join(lstFilters.ToArray, " AND ")
                End If

                ' Add filter to select statement
                strSelectSQL = strSelectSQL & strFilter

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 3. Connect to database and create a datatable from the resulting data
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Loads a datatable from the database
                Using Cn As New SqlConnection(g_strConnectionString)
                    Cn.Open()
                    Using Cmd As New SqlCommand(strSelectSQL, Cn)
                        Cmd.CommandTimeout = 60
                        ' add parameters
                        Cmd.Parameters.AddRange(aspParams) ' use passed Params
                        Using da As New SqlDataAdapter(Cmd)
                            dst = New clsDsPosTillCountDenominations()      ' Get the datatable structure from the strongly typed dataset (allows adding columns internal to the dataset, some of which may not exist in the actual table)
                            da.Fill(dst, "PosTillCountDenominations")      ' Fill the datatable (with actual presentation fields as defined)
                        End Using
                    End Using
                    Cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " + ex.Message, ex)
            End Try

            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            '// Return datatable
            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            Return dst   ' return datatable
        End Using   ' End of perf trace for function call
    End Function


    ''' <summary>
    ''' Returns a strongly typed dataset of all records matching the SQL filter sorted as specified
    ''' </summary>
    ''' <param name="strOrderBy">String: Comma separated list of order by columns and directions.(Column1 DESC, Column2,...) </param>
    ''' <param name="aspParams">Filter parameters</param>
    ''' <returns>Strongly typed dataset Or "Nothing" if something goes wrong</returns>
    ''' <remarks>Filter parameters must Not be empty And use "@" to prefix names.</remarks>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPosTillCountDenominations
        ' Purpose   : Returns a strongly typed dataset of all records matching the SQL filter
        ' Inputs    : DB Parameter Name/Value pairs
        ' Outputs: - passed by reference:  None
        '          - function return value: strongly typed dataset or "Nothing" if something goes wrong
        ' Notes     : - Use Drop-down selection to choose from the command options in the Code Colleciton Transaction Procedure
        '           : - saved as 'procTransactionGetDataSet'
        '           : - Filter parameters must not be empty and use "@" to prefix names
        '============================================================================================================

        Using trace As New modPerformance.TraceObject()
            ' This combines the GetDataSetLike filter with a required, validated sort.
            Dim dst As clsDsPosTillCountDenominations
            Try

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 1. Initialise variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Declare variables
                ' Issue: language of strFilter for SQL tables may be different from other classses. replaced "And end "=" with "like" using Find/Replace
                Dim strSelectSQL As String                                  ' Optional: the Full SQL Select Statement For this transaction. Having this makes debugging easier. If Not, simply use the SQL Code in the cmd object below instead of this variable.
                Dim lstFilters As New List(Of String)                       ' List of filters, that will be converted to a comma separated string. These are always constructed automatically using the passed Parameter array (aspParams).
                Dim strFilter As String                                     ' SQL Filter string that is used for the SELECT WHERE clause. This is always constructed automatically using the passed Parameter array (aspParams).

                ' Set default Parameter values
                strSelectSQL = "SELECT" & _
                                    " [DenominationID], [Name], [Value], [SortIndex] " & _
                                " FROM [PosTillCountDenominations]"

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 2. Set passed variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Construct Filters for SQL
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Like GetDataSetLike: LIKE for strings and = for everything else.
                    If TypeOf sp.Value Is String Then
                        lstFilters.Add("[" + sp.ParameterName.Trim("@"c) + "] LIKE " + sp.ParameterName)
                    Else
                        lstFilters.Add("[" + sp.ParameterName.Trim("@"c) + "] = " + sp.ParameterName)
                    End If
                Next

                If lstFilters.Count > 0 Then
                    strFilter = " WHERE " + Join(lstFilters.ToArray, " AND ")
                End If

                ' Add Filter to SelectStatement
                strSelectSQL = strSelectSQL & strFilter
                ' The sort goes after the filter. CheckOrderBy throws on an empty or unknown
                ' column list before the connection opens.
                strSelectSQL = strSelectSQL & " ORDER BY " & CheckOrderBy(strOrderBy)

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 3. Connect to database and create a datatable from the resulting data
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Loads a datatable from the database
                Using Cn As New SqlConnection(g_strConnectionString)
                    Cn.Open()
                    Using Cmd As New SqlCommand(strSelectSQL, Cn)
                        Cmd.CommandTimeout = 60
                        ' add parameters
                        Cmd.Parameters.AddRange(aspParams) ' use passed Params
                        Using da As New SqlDataAdapter(Cmd)
                            dst = New clsDsPosTillCountDenominations()      ' Get the datatable structure from the strongly typed dataset (allows adding columns internal to the dataset, some of which may not exist in the actual table)
                            da.Fill(dst, "PosTillCountDenominations")      ' Fill the datatable (with actual presentation fields as defined)
                        End Using
                    End Using
                    Cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " + ex.Message, ex)
            End Try

            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            '// Return datatable
            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            Return dst   ' return datatable
        End Using   ' End of perf trace for function call
    End Function

    ''' <summary>
    ''' Returns a strongly typed dataset for the selected record
    ''' </summary>
    ''' <param name="intDenominationID">Int: Primary key integer value for table</param>
    ''' <returns>Strongly typed dataset Or "Nothing" if something goes wrong</returns>
    Friend Shared Function GetDataSet(intDenominationID As Integer) As clsDsPosTillCountDenominations
        ' Purpose   : Returns a strongly typed dataset for the selected record
        ' Created: 1/17/2018 12:52:46 PM
        ' Notes: - Use Drop-down selection to choose from the command options in the Code Colleciton Transaction Procedure
        '      : - saved as 'procTransactionGetDataSetByPrimaryKey'

        Using trace As New modPerformance.TraceObject()
            ' Same key lookup as GetDataTable, but the result is a dataset. No match leaves its
            ' table empty.
            Dim ds As clsDsPosTillCountDenominations
            Try

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 1. Initialise variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Declare variables
                Dim strSelectSQL As String
                ' Set default Parameter values
                strSelectSQL = "SELECT" & _
                                    " [DenominationID], [Name], [Value], [SortIndex] " & _
                                " FROM [PosTillCountDenominations]" & _
                                " WHERE" & _
                                    " [DenominationID] = @DenominationID"

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 2. Set passed variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Nothing to set

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 3. Connect to database and create a datatable from the resulting data
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Loads a dataset from the database
                Using Cn As New SqlConnection(g_strConnectionString)
                    Cn.Open()
                    Using Cmd As New SqlCommand(strSelectSQL, Cn)
                        Cmd.CommandTimeout = 60
                        ' add parameters
                        Cmd.Parameters.AddWithValue("@DenominationID", intDenominationID)
                        Using da As New SqlDataAdapter(Cmd)
                            ds = New clsDsPosTillCountDenominations()      ' Get the datatable structure from the strongly typed dataset (allows adding columns internal to the dataset, some of which may not exist in the actual table)
                            da.Fill(ds, "PosTillCountDenominations")      ' Fill the datatable (with actual presentation fields as defined)
                        End Using
                    End Using
                    Cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " + ex.Message, ex)
            End Try

            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            '// Return dataset
            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            Return ds   ' return datatable
        End Using   ' End of perf trace for function call
    End Function


    ''' <summary>
    ''' Returns a Strongly typed dataset sorted as specified.
    ''' </summary>
    ''' <param name="strOrderBy">String: comma separated list of Order By Columns and direction. (Column1 DESC, Column2, ...)</param>
    ''' <param name="intDenominationID">int: Primary Key Integer Value for Table</param>
    ''' <returns> Strongly typed dataset sorted as specified. Or "Nothing" if something goes wrong.</returns>
    Friend Shared Function GetDataSetSort(strOrderBy As String,
     intDenominationID As Integer) As clsDsPosTillCountDenominations
        ' Purpose   : Returns a strongly typed dataset for the selected record
        ' Created: 1/17/2018 12:52:46 PM
        ' Notes: - Use Drop-down selection to choose from the command options in the Code Colleciton Transaction Procedure
        '      : - saved as 'procTransactionGetDataSetByPrimaryKeySort'

        Using trace As New modPerformance.TraceObject()
            ' The key lookup plus a required sort. An empty sort list throws even though the key
            ' already narrows the rows.
            Dim ds As clsDsPosTillCountDenominations
            Try

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 1. Initialise variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Declare variables
                Dim strSelectSQL As String
                ' Set default Parameter values
                strSelectSQL = "SELECT" & _
                                " [DenominationID], [Name], [Value], [SortIndex] " & _
                                " FROM [PosTillCountDenominations]" & _
                                " WHERE" & _
                                    " [DenominationID] = @DenominationID" & _
                                " ORDER BY " & CheckOrderBy(strOrderBy)

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 2. Set passed variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Nothing to set

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 3. Connect to database and create a datatable from the resulting data
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Loads a dataset from the database
                Using Cn As New SqlConnection(g_strConnectionString)
                    Cn.Open()
                    Using Cmd As New SqlCommand(strSelectSQL, Cn)
                        Cmd.CommandTimeout = 60
                        ' add parameters
                        Cmd.Parameters.AddWithValue("@DenominationID", intDenominationID)
                        Using da As New SqlDataAdapter(Cmd)
                            ds = New clsDsPosTillCountDenominations()      ' Get the datatable structure from the strongly typed dataset (allows adding columns internal to the dataset, some of which may not exist in the actual table)
                            da.Fill(ds, "PosTillCountDenominations")      ' Fill the datatable (with actual presentation fields as defined)
                        End Using
                    End Using
                    Cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " + ex.Message, ex)
            End Try

            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            '// Return dataset
            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            Return ds   ' return datatable
        End Using   ' End of perf trace for function call
    End Function

    ''' <summary>
    ''' This runs the same query and gives the same result as GetDataSet(intDenominationID). No
    ''' match gives a dataset with an empty table, and failures throw rather than return Nothing.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal intDenominationID As Integer) As clsDsPosTillCountDenominations
        ' Purpose   : Returns a strongly typed dataset for the selected record
        ' Inputs    : Primary Key Values
        ' Outputs   : Functions return value: Strongly typed dataset for the selected record
        '============================================================================================================

        Using trace As New modPerformance.TraceObject()
            Dim ds As clsDsPosTillCountDenominations
            Try

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Declare variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                Dim strSelectSQL As String

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Set default Parameter values
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                strSelectSQL = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID"

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Connect to database and create a dataset from the resulting data
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                Using Cn As New SqlConnection(g_strConnectionString)
                    Cn.Open()
                    Using Cmd As New SqlCommand(strSelectSQL, Cn)
                        Cmd.CommandTimeout = 60
                        ' The Integer argument makes this parameter an int on the server, matching
                        ' the key comparison.
                        Cmd.Parameters.AddWithValue("@DenominationID", intDenominationID)
                        Using da As New SqlDataAdapter(Cmd)
                            ds = New clsDsPosTillCountDenominations()
                            da.Fill(ds, "PosTillCountDenominations")
                        End Using
                    End Using
                    Cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetRecord: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try

            '///////////////////////////////////////////////////////////////////////////////////////////////////////////////
            ' Return Dataset
            '///////////////////////////////////////////////////////////////////////////////////////////////////////////////
            Return (ds)
        End Using   ' End of perf trace for function call
    End Function

    ''' <summary>
    ''' This uses the exact-match filter of GetDataSet(aspParams), with every value compared by =.
    ''' With no parameters it returns the whole table rather than one record, and the parameter
    ''' objects cannot be reused in another call.
    ''' </summary>
    Friend Shared Function GetRecord(ParamArray aspParams() As SqlParameter) As clsDsPosTillCountDenominations
        ' Purpose   : Returns a strongly typed dataset of all records matching the SQL filter
        ' Inputs    : DB Parameter Name/Value pairs
        ' Outputs: - passed by reference:  None
        '          - function return value: strongly typed dataset or "Nothing" if something goes wrong
        '============================================================================================================

        Using trace As New modPerformance.TraceObject()
            Dim ds As clsDsPosTillCountDenominations
            Try

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 1. Initialise variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Declare variables
                Dim strSelectSQL As String                                  ' Optional: the Full SQL Select Statement For this transaction. Having this makes debugging easier. If Not, simply use the SQL Code in the cmd object below instead of this variable.
                Dim lstFilters As New List(Of String)                       ' List of filters, that will be converted to a comma separated string. These are always constructed automatically using the passed Parameter array (aspParams).
                Dim strFilter As String                                     ' SQL Filter string that is used for the SELECT WHERE clause. This is always constructed automatically using the passed Parameter array (aspParams).

                ' Set default Parameter values
                strSelectSQL = "SELECT" & _
                                    " [DenominationID], [Name], [Value], [SortIndex] " & _
                                " FROM [PosTillCountDenominations]"

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 2. Set passed variables
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Construct Filters for SQL
                For Each sp As SqlParameter In aspParams
                    ' The '@' rule and column naming are the same as in GetDataTableLike. A
                    ' failure here is wrapped by the general Catch.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    lstFilters.Add("[" + sp.ParameterName.Trim("@"c) + "] = " + sp.ParameterName)
                Next
                If lstFilters.Count > 0 Then
                    strFilter = " WHERE " + Join(lstFilters.ToArray, " AND ")
                End If

                ' Add filter to select statement
                strSelectSQL = strSelectSQL & strFilter

                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                '// 3. Connect to database and create a dataset from the resulting data
                '////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' Loads a dataset from the database
                Using Cn As New SqlConnection(g_strConnectionString)
                    Cn.Open()
                    Using cmd As New SqlCommand(strSelectSQL, Cn)
                        cmd.CommandTimeout = 60
                        ' add parameters
                        cmd.Parameters.AddRange(aspParams) ' use passed Params
                        Using da As New SqlDataAdapter(cmd)
                            ds = New clsDsPosTillCountDenominations()         ' Get the datatable structure from the strongly typed dataset (allows adding columns internal to the dataset, some of which may not exist in the actual table)
                            da.Fill(ds, "PosTillCountDenominations")      ' Fill the datatable (with actual presentation fields as defined)
                        End Using
                    End Using
                    Cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The original exception stays as InnerException, so a SqlException can still be
                ' inspected through it.
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetRecord: Error retrieving data from table ""PosTillCountDenominations"": " + ex.Message, ex)
            End Try

            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            '// Return dataset
            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            Return (ds) ' return datatable
        End Using   ' End of perf trace for function call
    End Function

    ''' <summary>
    ''' Checks that the Order By clause only lists known columns with an optional sort direction.
    ''' </summary>
    ''' <param name="strOrderBy">Comma separated list of Order By Columns and direction.</param>
    ''' <returns>The unchanged Order By clause</returns>
    Private Shared Function CheckOrderBy(strOrderBy As String) As String
        ' Nothing becomes "" and splits into one empty part, which fails the pattern, so an empty
        ' or missing sort list always throws. Every Sort method therefore needs at least one
        ' column. Each comma-separated part must be one of the four columns, with or without
        ' brackets, optionally followed by ASC or DESC, in any letter case, with spaces allowed
        ' around it. Example: "SortIndex, [Value] desc" passes. "SortIndex," fails on its empty
        ' second part, and "Name COLLATE X" fails on the extra word.
        For Each strPart As String In If(strOrderBy, "").Split(","c)
            If Not Regex.IsMatch(strPart, "^\s*\[?(DenominationID|Name|Value|SortIndex)\]?(\s+(ASC|DESC))?\s*$", RegexOptions.IgnoreCase) Then
                Throw New ApplicationException("Invalid Order By clause: " & strOrderBy)
            End If
        Next
        ' The text is returned exactly as passed, not rebuilt, so whatever follows ORDER BY is
        ' always a string that has passed the check above.
        Return strOrderBy
    End Function

End Class
