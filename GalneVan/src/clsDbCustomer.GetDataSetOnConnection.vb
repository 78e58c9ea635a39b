' Reads rows of the Customer table over a caller-supplied SqlConnection and returns them either as
' a clsDtCustomer or as a clsDsCustomer whose rows sit in a table named "Customer". Every method
' builds one SELECT of the same 19 columns, optionally adds a WHERE and an ORDER BY, and then
' fills the result through a SqlDataAdapter. WHERE conditions come either from a fixed
' @fldCustomerID parameter or from caller-supplied SqlParameter objects, whose names, minus the
' leading "@", become the column names. Any sort text must first pass ValidateOrderBy, which
' checks it against the astrSortColumns list shared by every sorting method. Every failure except
' a thread abort reaches the caller as an ApplicationException wrapping the original exception.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCustomer
    ''' <summary>
    ''' Returns a clsDtCustomer filtered by any number of caller parameters and ordered by
    ''' strOrderBy. String-valued parameters match with LIKE and all others with "=". With no
    ''' parameters it returns every row, still sorted.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtCustomer
        ' The trace object spans the whole call and is disposed when the function leaves, whether
        ' it returns or throws. Both catch blocks report to it before rethrowing.
        Using trace As New modPerformance.TraceObject()
            Dim strSQL As String
            Try
                ' Runs inside the Try, so a rejected sort expression reaches the caller as an
                ' ApplicationException whose InnerException is the ArgumentException from
                ' ValidateOrderBy. It runs before any command is created, so nothing is sent to
                ' the server when the sort is rejected.
                ValidateOrderBy(strOrderBy)
                ' Collects one condition per parameter; they are joined with AND once the loop
                ' ends.
                Dim sParams As New List(Of String)

                ' The column list and its order match astrSortColumns at the bottom of the file. A
                ' column added here can only be used for sorting once it is also added there.
                strSQL = "SELECT " & _
                    "[fldCustomerID], " & _
                    "[fldCustomerCode], " & _
                    "[fldCustomerName], " & _
                    "[fldCustomerAddress], " & _
                    "[fldCustomerCity], " & _
                    "[fldCustomerState], " & _
                    "[fldCustomerPostcode], " & _
                    "[fldCustomerTel], " & _
                    "[fldCustomerFax], " & _
                    "[fldCustomerEmail], " & _
                    "[fldCustomerWeb], " & _
                    "[fldCustomerABN], " & _
                    "[fldCustomerContact1], " & _
                    "[fldCustomerContact2], " & _
                    "[fldCustomerActive], " & _
                    "[fldCustomerPoints], " & _
                    "[IsPosCustomer], " & _
                    "[PosDiscountTypeID], " & _
                    "[PosDiscountReasonID] " & _
                    "FROM [Customer]"

                ' The column in each condition is taken from the parameter's own name, so a
                ' parameter named "@fldCustomerCity" filters on [fldCustomerCity]. The name
                ' therefore has to be an actual column of Customer, or the server rejects the
                ' query when Fill runs.
                For Each prm In aspParams
                    ' The same name serves both as the column (after trimming) and as the
                    ' placeholder in the SQL text, so a name without the leading "@" is refused
                    ' before any SQL is built.
                    If prm.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prm.ParameterName)
                    ' The choice depends on the runtime type of Value, not on SqlDbType. A String
                    ' value such as "Smi%" gives "[fldCustomerName] LIKE @fldCustomerName", so any
                    ' % or _ wildcards come from the caller's value.
                    If TypeOf prm.Value Is String Then
                        ' Trim removes "@" from both ends of the name, so "@fldCustomerCode"
                        ' becomes the column fldCustomerCode inside the brackets.
                        sParams.Add("[" & prm.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & prm.ParameterName)
                    Else
                        ' Numbers, booleans, dates and any other non-string value, including
                        ' DBNull, get an exact "=" comparison.
                        sParams.Add("[" & prm.ParameterName.Trim(New Char() {"@"c}) & "] = " & prm.ParameterName)
                    End If
                Next
                ' Example: parameters @fldCustomerState = "V%" and @fldCustomerActive = True give
                ' " WHERE [fldCustomerState] LIKE @fldCustomerState AND [fldCustomerActive] =
                ' @fldCustomerActive". An empty ParamArray leaves the query unfiltered.
                If sParams.Count > 0 Then strSQL &= " WHERE " & Join(sParams.ToArray, " AND ")
                ' The sort text is appended exactly as the caller wrote it, after any WHERE
                ' clause, because SQL requires ORDER BY to come last. ValidateOrderBy only checks
                ' this text; it never rewrites it.
                strSQL &= " ORDER BY " & strOrderBy

                ' The command uses the caller's connection, and this code never opens, closes or
                ' disposes that connection itself, so the connection's lifetime stays with the
                ' caller.
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    ' Allows sixty seconds, twice the SqlCommand default of thirty, before the
                    ' query fails with a timeout.
                    cmCommand.CommandTimeout = 60
                    ' The same parameter objects that produced the WHERE text are attached here,
                    ' so the placeholders in the SQL and the names in the collection always agree.
                    ' A SqlParameter can belong to only one parameter collection, so each call
                    ' needs parameter objects that are not already attached to another command.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        ' A new table is created on each call, so results from separate calls
                        ' share no rows.
                        Dim dtData As New clsDtCustomer
                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards. A connection that is already open is left open.
                        daAdapter.Fill(dtData)
                        ' Returning inside the Using blocks still disposes the adapter and the
                        ' command. The filled table is disconnected from both and stays usable
                        ' afterwards.
                        Return dtData
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is reported to the trace and then rethrown unchanged, so it never
                ' reaches the general handler below, which would wrap it.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Wraps everything else, including SqlException, timeouts and the
                ' ArgumentException from sort validation. The original exception is kept as
                ' InnerException, and its message is appended to the new text.
                Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Fetches the rows whose fldCustomerID equals the given value into a clsDtCustomer. An ID with
    ''' no matching row gives an empty table, not an error.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal lngfldCustomerID As Int64) As clsDtCustomer
        Using trace As New modPerformance.TraceObject()
            Dim strSQL As String
            Try
                ' The ID is compared through the @fldCustomerID placeholder; its value is never
                ' concatenated into the SQL text.
                strSQL = "SELECT " & _
                    "[fldCustomerID], " & _
                    "[fldCustomerCode], " & _
                    "[fldCustomerName], " & _
                    "[fldCustomerAddress], " & _
                    "[fldCustomerCity], " & _
                    "[fldCustomerState], " & _
                    "[fldCustomerPostcode], " & _
                    "[fldCustomerTel], " & _
                    "[fldCustomerFax], " & _
                    "[fldCustomerEmail], " & _
                    "[fldCustomerWeb], " & _
                    "[fldCustomerABN], " & _
                    "[fldCustomerContact1], " & _
                    "[fldCustomerContact2], " & _
                    "[fldCustomerActive], " & _
                    "[fldCustomerPoints], " & _
                    "[IsPosCustomer], " & _
                    "[PosDiscountTypeID], " & _
                    "[PosDiscountReasonID] " & _
                    "FROM [Customer] " & _
                    "WHERE " & _
                    "[fldCustomerID] = @fldCustomerID"

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Int64 argument, which gives a
                    ' bigint parameter.
                    cmCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dtData As New clsDtCustomer
                        daAdapter.Fill(dtData)
                        Return dtData
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Performs the same fldCustomerID lookup as GetDataTable, with a validated ORDER BY added.
    ''' Because the ID is matched by equality, the sort only changes the result when more than one
    ''' row shares that ID.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldCustomerID As Int64) As clsDtCustomer
        Using trace As New modPerformance.TraceObject()
            Dim strSQL As String
            Try
                ValidateOrderBy(strOrderBy)
                ' Here the ORDER BY is concatenated into the statement itself, directly after the
                ' fixed WHERE clause.
                strSQL = "SELECT " & _
                    "[fldCustomerID], " & _
                    "[fldCustomerCode], " & _
                    "[fldCustomerName], " & _
                    "[fldCustomerAddress], " & _
                    "[fldCustomerCity], " & _
                    "[fldCustomerState], " & _
                    "[fldCustomerPostcode], " & _
                    "[fldCustomerTel], " & _
                    "[fldCustomerFax], " & _
                    "[fldCustomerEmail], " & _
                    "[fldCustomerWeb], " & _
                    "[fldCustomerABN], " & _
                    "[fldCustomerContact1], " & _
                    "[fldCustomerContact2], " & _
                    "[fldCustomerActive], " & _
                    "[fldCustomerPoints], " & _
                    "[IsPosCustomer], " & _
                    "[PosDiscountTypeID], " & _
                    "[PosDiscountReasonID] " & _
                    "FROM [Customer] " & _
                    "WHERE " & _
                    "[fldCustomerID] = @fldCustomerID " & _
                    "ORDER BY " & strOrderBy

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dtData As New clsDtCustomer
                        daAdapter.Fill(dtData)
                        Return dtData
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole Customer table, unfiltered and unsorted, into a new clsDsCustomer, so row
    ''' order is whatever the server returns.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsCustomer
        Using trace As New modPerformance.TraceObject()
            Dim strSQL As String
            Try
                strSQL = "SELECT " & _
                    "[fldCustomerID], " & _
                    "[fldCustomerCode], " & _
                    "[fldCustomerName], " & _
                    "[fldCustomerAddress], " & _
                    "[fldCustomerCity], " & _
                    "[fldCustomerState], " & _
                    "[fldCustomerPostcode], " & _
                    "[fldCustomerTel], " & _
                    "[fldCustomerFax], " & _
                    "[fldCustomerEmail], " & _
                    "[fldCustomerWeb], " & _
                    "[fldCustomerABN], " & _
                    "[fldCustomerContact1], " & _
                    "[fldCustomerContact2], " & _
                    "[fldCustomerActive], " & _
                    "[fldCustomerPoints], " & _
                    "[IsPosCustomer], " & _
                    "[PosDiscountTypeID], " & _
                    "[PosDiscountReasonID] " & _
                    "FROM [Customer]"

                ' With no WHERE clause, the 60-second timeout has to cover reading every row of
                ' the table.
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsData As New clsDsCustomer
                        ' Passing "Customer" maps the result into the dataset's table of that
                        ' name. The adapter creates that table if the dataset has none by that
                        ' name, and callers reach the rows through it.
                        daAdapter.Fill(dsData, "Customer")
                        Return dsData
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like the unfiltered GetDataSet, with the rows ordered by the validated strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsCustomer
        Using trace As New modPerformance.TraceObject()
            Dim strSQL As String
            Try
                ' Example: "fldCustomerName DESC, fldCustomerCode" passes, while "fldCustomerName
                ' DESCENDING" fails because a second word must be ASC or DESC.
                ValidateOrderBy(strOrderBy)
                strSQL = "SELECT " & _
                    "[fldCustomerID], " & _
                    "[fldCustomerCode], " & _
                    "[fldCustomerName], " & _
                    "[fldCustomerAddress], " & _
                    "[fldCustomerCity], " & _
                    "[fldCustomerState], " & _
                    "[fldCustomerPostcode], " & _
                    "[fldCustomerTel], " & _
                    "[fldCustomerFax], " & _
                    "[fldCustomerEmail], " & _
                    "[fldCustomerWeb], " & _
                    "[fldCustomerABN], " & _
                    "[fldCustomerContact1], " & _
                    "[fldCustomerContact2], " & _
                    "[fldCustomerActive], " & _
                    "[fldCustomerPoints], " & _
                    "[IsPosCustomer], " & _
                    "[PosDiscountTypeID], " & _
                    "[PosDiscountReasonID] " & _
                    "FROM [Customer] " & _
                    "ORDER BY " & strOrderBy

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsData As New clsDsCustomer
                        daAdapter.Fill(dsData, "Customer")
                        Return dsData
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters by equality only. Unlike GetDataSetLike, string values are compared with "=" here,
    ''' so "Smi%" matches only a value literally equal to "Smi%".
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsCustomer
        Using trace As New modPerformance.TraceObject()
            Dim strSQL As String
            Try
                Dim sParams As New List(Of String)
                strSQL = "SELECT " & _
                    "[fldCustomerID], " & _
                    "[fldCustomerCode], " & _
                    "[fldCustomerName], " & _
                    "[fldCustomerAddress], " & _
                    "[fldCustomerCity], " & _
                    "[fldCustomerState], " & _
                    "[fldCustomerPostcode], " & _
                    "[fldCustomerTel], " & _
                    "[fldCustomerFax], " & _
                    "[fldCustomerEmail], " & _
                    "[fldCustomerWeb], " & _
                    "[fldCustomerABN], " & _
                    "[fldCustomerContact1], " & _
                    "[fldCustomerContact2], " & _
                    "[fldCustomerActive], " & _
                    "[fldCustomerPoints], " & _
                    "[IsPosCustomer], " & _
                    "[PosDiscountTypeID], " & _
                    "[PosDiscountReasonID] " & _
                    "FROM [Customer]"

                For Each prm In aspParams
                    If prm.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prm.ParameterName)
                    ' Every condition uses "=", whatever the type of the parameter's value.
                    sParams.Add("[" & prm.ParameterName.Trim(New Char() {"@"c}) & "] = " & prm.ParameterName)
                Next
                ' With no parameters the result is the whole table, the same as from the
                ' parameterless GetDataSet overload.
                If sParams.Count > 0 Then strSQL &= " WHERE " & Join(sParams.ToArray, " AND ")

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsData As New clsDsCustomer
                        ' Rows land in the dataset's "Customer" table, as in the other dataset
                        ' overloads.
                        daAdapter.Fill(dsData, "Customer")
                        Return dsData
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter of the ParamArray GetDataSet with a validated sort. Validation
    ''' runs first, so a bad sort is rejected before any parameter name is checked.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsCustomer
        Using trace As New modPerformance.TraceObject()
            Dim strSQL As String
            Try
                ValidateOrderBy(strOrderBy)
                Dim sParams As New List(Of String)
                strSQL = "SELECT " & _
                    "[fldCustomerID], " & _
                    "[fldCustomerCode], " & _
                    "[fldCustomerName], " & _
                    "[fldCustomerAddress], " & _
                    "[fldCustomerCity], " & _
                    "[fldCustomerState], " & _
                    "[fldCustomerPostcode], " & _
                    "[fldCustomerTel], " & _
                    "[fldCustomerFax], " & _
                    "[fldCustomerEmail], " & _
                    "[fldCustomerWeb], " & _
                    "[fldCustomerABN], " & _
                    "[fldCustomerContact1], " & _
                    "[fldCustomerContact2], " & _
                    "[fldCustomerActive], " & _
                    "[fldCustomerPoints], " & _
                    "[IsPosCustomer], " & _
                    "[PosDiscountTypeID], " & _
                    "[PosDiscountReasonID] " & _
                    "FROM [Customer]"

                For Each prm In aspParams
                    If prm.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prm.ParameterName)
                    sParams.Add("[" & prm.ParameterName.Trim(New Char() {"@"c}) & "] = " & prm.ParameterName)
                Next
                If sParams.Count > 0 Then strSQL &= " WHERE " & Join(sParams.ToArray, " AND ")
                ' ORDER BY follows the optional WHERE. With no parameters, the statement is the
                ' plain SELECT followed by " ORDER BY " and the sort text.
                strSQL &= " ORDER BY " & strOrderBy

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsData As New clsDsCustomer
                        daAdapter.Fill(dsData, "Customer")
                        Return dsData
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Dataset version of the LIKE filter without a sort: string values match with LIKE and
    ''' everything else with "=".
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsCustomer
        Using trace As New modPerformance.TraceObject()
            Dim strSQL As String
            Try
                Dim sParams As New List(Of String)
                strSQL = "SELECT " & _
                    "[fldCustomerID], " & _
                    "[fldCustomerCode], " & _
                    "[fldCustomerName], " & _
                    "[fldCustomerAddress], " & _
                    "[fldCustomerCity], " & _
                    "[fldCustomerState], " & _
                    "[fldCustomerPostcode], " & _
                    "[fldCustomerTel], " & _
                    "[fldCustomerFax], " & _
                    "[fldCustomerEmail], " & _
                    "[fldCustomerWeb], " & _
                    "[fldCustomerABN], " & _
                    "[fldCustomerContact1], " & _
                    "[fldCustomerContact2], " & _
                    "[fldCustomerActive], " & _
                    "[fldCustomerPoints], " & _
                    "[IsPosCustomer], " & _
                    "[PosDiscountTypeID], " & _
                    "[PosDiscountReasonID] " & _
                    "FROM [Customer]"

                For Each prm In aspParams
                    If prm.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prm.ParameterName)
                    ' Only the .NET type of Value is tested here, so an ID passed as the string
                    ' "42" takes the LIKE branch rather than the "=" branch.
                    If TypeOf prm.Value Is String Then
                        sParams.Add("[" & prm.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & prm.ParameterName)
                    Else
                        sParams.Add("[" & prm.ParameterName.Trim(New Char() {"@"c}) & "] = " & prm.ParameterName)
                    End If
                Next
                ' Conditions are joined only with AND, so these parameters cannot express an OR
                ' between columns.
                If sParams.Count > 0 Then strSQL &= " WHERE " & Join(sParams.ToArray, " AND ")

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsData As New clsDsCustomer
                        daAdapter.Fill(dsData, "Customer")
                        Return dsData
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Dataset version of GetDataTableLikeSort: LIKE for string values, "=" for all others, then
    ''' the validated ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsCustomer
        Using trace As New modPerformance.TraceObject()
            Dim strSQL As String
            Try
                ValidateOrderBy(strOrderBy)
                Dim sParams As New List(Of String)
                strSQL = "SELECT " & _
                    "[fldCustomerID], " & _
                    "[fldCustomerCode], " & _
                    "[fldCustomerName], " & _
                    "[fldCustomerAddress], " & _
                    "[fldCustomerCity], " & _
                    "[fldCustomerState], " & _
                    "[fldCustomerPostcode], " & _
                    "[fldCustomerTel], " & _
                    "[fldCustomerFax], " & _
                    "[fldCustomerEmail], " & _
                    "[fldCustomerWeb], " & _
                    "[fldCustomerABN], " & _
                    "[fldCustomerContact1], " & _
                    "[fldCustomerContact2], " & _
                    "[fldCustomerActive], " & _
                    "[fldCustomerPoints], " & _
                    "[IsPosCustomer], " & _
                    "[PosDiscountTypeID], " & _
                    "[PosDiscountReasonID] " & _
                    "FROM [Customer]"

                For Each prm In aspParams
                    If prm.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prm.ParameterName)
                    If TypeOf prm.Value Is String Then
                        sParams.Add("[" & prm.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & prm.ParameterName)
                    Else
                        sParams.Add("[" & prm.ParameterName.Trim(New Char() {"@"c}) & "] = " & prm.ParameterName)
                    End If
                Next
                If sParams.Count > 0 Then strSQL &= " WHERE " & Join(sParams.ToArray, " AND ")
                ' Example: strOrderBy "[fldCustomerCity], fldCustomerName DESC" is appended
                ' unchanged after any WHERE conditions.
                strSQL &= " ORDER BY " & strOrderBy

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsData As New clsDsCustomer
                        daAdapter.Fill(dsData, "Customer")
                        Return dsData
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Overload resolution picks this version for an Int64 second argument, because that argument
    ''' cannot bind to the SqlParameter ParamArray. It fetches the rows with that fldCustomerID into
    ''' the dataset's Customer table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal lngfldCustomerID As Int64) As clsDsCustomer
        Using trace As New modPerformance.TraceObject()
            Dim strSQL As String
            Try
                strSQL = "SELECT " & _
                    "[fldCustomerID], " & _
                    "[fldCustomerCode], " & _
                    "[fldCustomerName], " & _
                    "[fldCustomerAddress], " & _
                    "[fldCustomerCity], " & _
                    "[fldCustomerState], " & _
                    "[fldCustomerPostcode], " & _
                    "[fldCustomerTel], " & _
                    "[fldCustomerFax], " & _
                    "[fldCustomerEmail], " & _
                    "[fldCustomerWeb], " & _
                    "[fldCustomerABN], " & _
                    "[fldCustomerContact1], " & _
                    "[fldCustomerContact2], " & _
                    "[fldCustomerActive], " & _
                    "[fldCustomerPoints], " & _
                    "[IsPosCustomer], " & _
                    "[PosDiscountTypeID], " & _
                    "[PosDiscountReasonID] " & _
                    "FROM [Customer] " & _
                    "WHERE " & _
                    "[fldCustomerID] = @fldCustomerID"

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsData As New clsDsCustomer
                        daAdapter.Fill(dsData, "Customer")
                        Return dsData
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Looks up rows by ID into a dataset and orders them by the validated sort text, which is
    ''' concatenated after the fixed WHERE.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldCustomerID As Int64) As clsDsCustomer
        Using trace As New modPerformance.TraceObject()
            Dim strSQL As String
            Try
                ValidateOrderBy(strOrderBy)
                strSQL = "SELECT " & _
                    "[fldCustomerID], " & _
                    "[fldCustomerCode], " & _
                    "[fldCustomerName], " & _
                    "[fldCustomerAddress], " & _
                    "[fldCustomerCity], " & _
                    "[fldCustomerState], " & _
                    "[fldCustomerPostcode], " & _
                    "[fldCustomerTel], " & _
                    "[fldCustomerFax], " & _
                    "[fldCustomerEmail], " & _
                    "[fldCustomerWeb], " & _
                    "[fldCustomerABN], " & _
                    "[fldCustomerContact1], " & _
                    "[fldCustomerContact2], " & _
                    "[fldCustomerActive], " & _
                    "[fldCustomerPoints], " & _
                    "[IsPosCustomer], " & _
                    "[PosDiscountTypeID], " & _
                    "[PosDiscountReasonID] " & _
                    "FROM [Customer] " & _
                    "WHERE " & _
                    "[fldCustomerID] = @fldCustomerID " & _
                    "ORDER BY " & strOrderBy

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsData As New clsDsCustomer
                        daAdapter.Fill(dsData, "Customer")
                        Return dsData
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same query with the same parameter as GetDataSet(connection, ID); only the error
    ''' text differs, naming GetRecord. An unknown ID gives an empty Customer table rather than
    ''' Nothing or an error.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal lngfldCustomerID As Int64) As clsDsCustomer
        Using trace As New modPerformance.TraceObject()
            Dim strSQL As String
            Try
                strSQL = "SELECT " & _
                    "[fldCustomerID], " & _
                    "[fldCustomerCode], " & _
                    "[fldCustomerName], " & _
                    "[fldCustomerAddress], " & _
                    "[fldCustomerCity], " & _
                    "[fldCustomerState], " & _
                    "[fldCustomerPostcode], " & _
                    "[fldCustomerTel], " & _
                    "[fldCustomerFax], " & _
                    "[fldCustomerEmail], " & _
                    "[fldCustomerWeb], " & _
                    "[fldCustomerABN], " & _
                    "[fldCustomerContact1], " & _
                    "[fldCustomerContact2], " & _
                    "[fldCustomerActive], " & _
                    "[fldCustomerPoints], " & _
                    "[IsPosCustomer], " & _
                    "[PosDiscountTypeID], " & _
                    "[PosDiscountReasonID] " & _
                    "FROM [Customer] " & _
                    "WHERE " & _
                    "[fldCustomerID] = @fldCustomerID"

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsData As New clsDsCustomer
                        daAdapter.Fill(dsData, "Customer")
                        Return dsData
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetRecord: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like the ParamArray GetDataSet overload, matching by equality only, with GetRecord in
    ''' the error text. Nothing here checks that exactly one row comes back.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsCustomer
        Using trace As New modPerformance.TraceObject()
            Dim strSQL As String
            Try
                Dim sParams As New List(Of String)
                strSQL = "SELECT " & _
                    "[fldCustomerID], " & _
                    "[fldCustomerCode], " & _
                    "[fldCustomerName], " & _
                    "[fldCustomerAddress], " & _
                    "[fldCustomerCity], " & _
                    "[fldCustomerState], " & _
                    "[fldCustomerPostcode], " & _
                    "[fldCustomerTel], " & _
                    "[fldCustomerFax], " & _
                    "[fldCustomerEmail], " & _
                    "[fldCustomerWeb], " & _
                    "[fldCustomerABN], " & _
                    "[fldCustomerContact1], " & _
                    "[fldCustomerContact2], " & _
                    "[fldCustomerActive], " & _
                    "[fldCustomerPoints], " & _
                    "[IsPosCustomer], " & _
                    "[PosDiscountTypeID], " & _
                    "[PosDiscountReasonID] " & _
                    "FROM [Customer]"

                For Each prm In aspParams
                    If prm.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prm.ParameterName)
                    ' Example: "@fldCustomerCode" with the value "C001" yields "[fldCustomerCode]
                    ' = @fldCustomerCode", with the value sent separately.
                    sParams.Add("[" & prm.ParameterName.Trim(New Char() {"@"c}) & "] = " & prm.ParameterName)
                Next
                If sParams.Count > 0 Then strSQL &= " WHERE " & Join(sParams.ToArray, " AND ")

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsData As New clsDsCustomer
                        daAdapter.Fill(dsData, "Customer")
                        Return dsData
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetRecord: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Lists the 19 column names that ValidateOrderBy accepts, mirroring the SELECT lists above.
    ''' The field is Shared and ReadOnly, so every call checks against the same array and the field
    ''' cannot be reassigned.
    ''' </summary>
    Private Shared ReadOnly astrSortColumns() As String = {
        "fldCustomerID", "fldCustomerCode", "fldCustomerName", "fldCustomerAddress",
        "fldCustomerCity", "fldCustomerState", "fldCustomerPostcode", "fldCustomerTel",
        "fldCustomerFax", "fldCustomerEmail", "fldCustomerWeb", "fldCustomerABN",
        "fldCustomerContact1", "fldCustomerContact2", "fldCustomerActive", "fldCustomerPoints",
        "IsPosCustomer", "PosDiscountTypeID", "PosDiscountReasonID"}

    ''' <summary>
    ''' Accepts a comma-separated list of terms, each a column from astrSortColumns, optionally in
    ''' square brackets and optionally followed by ASC or DESC; anything else throws
    ''' ArgumentException. Example: "fldCustomerName DESC, [fldCustomerID]" passes term by term.
    ''' </summary>
    Private Shared Sub ValidateOrderBy(ByVal strOrderBy As String)
        ' Checked separately so that a missing sort gives an ArgumentException rather than the
        ' NullReferenceException that Split would raise.
        If strOrderBy Is Nothing Then Throw New ArgumentException("Invalid sort expression.")
        ' An empty string or a trailing comma, as in "fldCustomerName,", produces an empty term,
        ' which fails the part count below.
        For Each strTerm As String In strOrderBy.Split(","c)
            ' Splitting on spaces and tabs with empty entries removed lets "fldCustomerName
            ' DESC" count as exactly two parts.
            Dim astrParts() As String = strTerm.Trim().Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            ' Zero parts means an empty term. Three or more parts, as in "fldCustomerName DESC
            ' NULLS", means extra words, which are refused.
            If astrParts.Length < 1 OrElse astrParts.Length > 2 Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
            Dim strColumn As String = astrParts(0)
            ' Only a matching outer pair of brackets is removed. "[]" is too short to strip and
            ' then fails the lookup, as does "[fldCustomerName" with a single bracket.
            If strColumn.Length > 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then strColumn = strColumn.Substring(1, strColumn.Length - 2)
            ' The comparison ignores case, so "FLDCUSTOMERNAME" passes, and the caller's own
            ' spelling is what goes into the SQL.
            If Not Array.Exists(astrSortColumns, Function(s) String.Equals(s, strColumn, StringComparison.OrdinalIgnoreCase)) Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
            ' The direction word is optional and accepted in any case, so "asc" and "Desc" both
            ' pass.
            If astrParts.Length = 2 AndAlso Not (String.Equals(astrParts(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrParts(1), "DESC", StringComparison.OrdinalIgnoreCase)) Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
        Next
    End Sub

End Class
