' Reads rows from the Operator table through a caller-supplied SqlConnection and returns them as a
' typed dataset, or as a single typed row in the GetDataRow methods. Every method starts from the
' same eleven-column SELECT. Most methods add a WHERE clause built from SqlParameter names:
' equality everywhere, and LIKE for string values in the Like variants. The Sort variants first
' check their ORDER BY text against g_strOrderByListPattern and then append it. Each method runs
' the statement through a SqlDataAdapter. Each one passes any exception to its TraceObject,
' rethrows thread aborts unchanged and wraps everything else in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOperator
#Region " GetDataSet Methods "

    ''' -----------------------------------------------------------------------------
    ''' 
    ''' <summary>
    ''' Returns the whole table as typed dataset.
    ''' </summary>
    ''' <remarks>
    ''' Returns the whole table as typed dataset.
    ''' </remarks>
    ''' <param name="scConnection">Open and valid SqlConnection object.</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsOperator

        ' The TraceObject covers the whole call, so both Catch blocks can hand it the exception
        ' before the Using block disposes it, whether the call succeeds or fails.
        Using LogTrace As New TraceObject()
            Try
                Dim strSQL As String
                ' The columns are named explicitly, which fixes the set and order of columns the
                ' adapter returns. Every method in this class repeats this list, so adding or
                ' renaming a column means editing each copy.
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], " & _
                        "[fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], " & _
                        "[fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                        "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] " & _
                        "FROM [Operator]"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Sixty seconds is double the SqlCommand default of 30. This query has no
                    ' filter and reads the whole table.
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsOperator As New clsDsOperator

                        ' Fill opens the connection itself if it is closed and returns it to that
                        ' state afterwards. An open connection is left open. The rows are mapped
                        ' to the table named "Operator" in the dataset.
                        sdaAdapter.Fill(dsOperator, "Operator")
                        ' Returning inside the Using blocks still disposes the adapter and the
                        ' command. The dataset is created outside any Using, so the caller can
                        ' still use it.
                        Return dsOperator
                    End Using
                End Using
            Catch ExThreadAbort As Threading.ThreadAbortException
                ' A thread abort is caught on its own so it is logged and then rethrown as is,
                ' instead of being wrapped by the general handler below. The runtime would raise
                ' it again at the end of this Catch in any case.
                LogTrace.Exception(ExThreadAbort)
                Throw
            Catch ex As Exception
                LogTrace.Exception(ex)
                ' Any other failure, such as a SqlException from the query or a timeout, reaches
                ' the caller as an ApplicationException. Its message names the table and repeats
                ' the original message, and the original exception is kept as InnerException.
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' -----------------------------------------------------------------------------
    ''' 
    ''' <summary>
    ''' Typically handy when grabbing sorted, non-filtered data. The method's
    ''' parameter strOrderBy defines the desired sort order.
    ''' </summary>
    ''' <param name="strOrderBy">The ORDER BY clause.</param>
    ''' <param name="scConnection">An active, valid SqlConnection object.</param>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsOperator

        Using LogTrace As New TraceObject()
            Try
                ' When strOrderBy is Nothing, the pattern test is skipped and the clause later
                ' becomes (SELECT NULL). Any other value goes into the SQL text verbatim, so it
                ' must match g_strOrderByListPattern first.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' This exception is thrown inside the Try, so the general Catch wraps it. The
                    ' caller sees "clsDbOperator.GetDataSet: Error retrieving data from table
                    ' "Operator": Invalid ORDER BY clause." with this exception as InnerException.
                    Throw New ApplicationException("Invalid ORDER BY clause.")
                End If

                Dim strSQL As String
                ' ORDER BY (SELECT NULL) is valid T-SQL that asks for no particular order, so a
                ' Nothing or empty strOrderBy still gives a well-formed statement. For example,
                ' "fldOperatorName DESC" produces "... FROM [Operator] ORDER BY fldOperatorName
                ' DESC".
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], " & _
                        "[fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], " & _
                        "[fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                        "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] " & _
                        "FROM [Operator] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Nothing from the caller is bound to this command. Only the checked ORDER BY text
                ' differs between calls.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsOperator As New clsDsOperator

                        sdaAdapter.Fill(dsOperator, "Operator")
                        Return dsOperator
                    End Using
                End Using
            Catch ExThreadAbort As Threading.ThreadAbortException
                LogTrace.Exception(ExThreadAbort)
                Throw
            Catch ex As Exception
                LogTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' -----------------------------------------------------------------------------
    ''' 
    ''' <summary>
    ''' Ideal for retrieving the dataset based on a WHERE clause.
    ''' </summary>
    ''' <remarks>
    ''' Ideal when retrieving the dataset based on a WHERE clause. Each parameter
    ''' needs to be a valid SqlParameter object, with its .ParameterName matching the
    ''' corresponding field name, and .Value contains the filtering value.
    ''' </remarks>
    ''' <param name="scConnection">An active, valid SqlConnection object</param>
    ''' <param name="aspParams">An array of SqlParameter objects</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsOperator

        Using LogTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                ' The list collects one condition per parameter. The conditions are joined only
                ' after every parameter name has passed the @ check.
                Dim lstWhere As New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], " & _
                            "[fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], " & _
                            "[fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                            "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] " & _
                            "FROM [Operator]"
                ' Because aspParams is a ParamArray, a call with no parameters passes an empty
                ' array. The loop then adds nothing, no WHERE is appended, and the whole table is
                ' returned.
                For Each spParam In aspParams
                    ' The parameter name serves both as the column name and as the SQL
                    ' placeholder, so it needs the leading @. A name without it is rejected before
                    ' any SQL is built, and the general Catch wraps that rejection.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Trim removes @ from both ends of the name to get the column. For example,
                    ' ParameterName "@fldOperatorActive" yields "[fldOperatorActive] =
                    ' @fldOperatorActive". The value never enters the SQL text; it travels only in
                    ' the parameter.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    ' Two parameters, @fldOperatorActive and @fldOperatorMaster, give "WHERE
                    ' [fldOperatorActive] = @fldOperatorActive AND [fldOperatorMaster] =
                    ' @fldOperatorMaster". The conditions follow the order of the array.
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The SqlParameter objects whose names were just written into the text are
                    ' attached here, so every placeholder has a value when the command runs.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsOperator As New clsDsOperator

                        sdaAdapter.Fill(dsOperator, "Operator")
                        Return dsOperator
                    End Using
                End Using
            Catch ExThreadAbort As Threading.ThreadAbortException
                LogTrace.Exception(ExThreadAbort)
                Throw
            Catch ex As Exception
                LogTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter of the parameter overload of GetDataSet with a checked ORDER BY
    ''' clause. The clause is tested before any SQL is built, so an invalid clause fails without
    ''' reaching the database.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsOperator

        Using LogTrace As New TraceObject()
            Try
                ' This is the same check as in the unfiltered GetDataSetSort: Nothing passes and
                ' becomes (SELECT NULL), and any other text must match the pattern.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause.")
                End If

                Dim strSQL As String

                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], " & _
                            "[fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], " & _
                            "[fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                            "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] " & _
                            "FROM [Operator]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' For example, "@fldOperatorCode" becomes "[fldOperatorCode] =
                    ' @fldOperatorCode", exactly as in the unsorted overload.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' ORDER BY is appended after the optional WHERE, as T-SQL requires. With no
                ' parameters the statement reads "... FROM [Operator] ORDER BY ..." directly.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameters are added after the text is complete. Their order in the
                    ' collection does not matter, because SqlClient binds them by name.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsOperator As New clsDsOperator

                        sdaAdapter.Fill(dsOperator, "Operator")
                        Return dsOperator
                    End Using
                End Using
            Catch ExThreadAbort As Threading.ThreadAbortException
                LogTrace.Exception(ExThreadAbort)
                Throw
            Catch ex As Exception
                LogTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' -----------------------------------------------------------------------------
    ''' 
    ''' <summary>
    ''' Useful for dynamically building SELECT statements based on a Search Object.
    ''' </summary>
    ''' <remarks>
    ''' Builds one condition per parameter from its ParameterName, which has to start
    ''' with "@": string values are compared with LIKE, other values with "=". Joins
    ''' the conditions with " AND " in between, then creates and fills the dataset.
    ''' </remarks>
    ''' <param name="scConnection">An open SqlConnection object.</param>
    ''' <param name="aspParams">A collection of SqlParameter objects</param>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsOperator

        Using LogTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], " & _
                            "[fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], " & _
                            "[fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                            "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] " & _
                            "FROM [Operator]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                spParam.ParameterName)
                    End If
                    ' TypeOf on a Nothing value is False, so only real String values get LIKE.
                    ' Numbers, Booleans, Nothing and DBNull.Value fall through to "=". Any
                    ' wildcards are part of the value itself: "Op%" matches values that start with
                    ' "Op", and a value with no % or _ behaves much like equality.
                    If TypeOf (spParam.Value) Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "]" & _
                                        " LIKE " & spParam.ParameterName)
                    Else
                        ' Values that are not strings are compared exactly, the same as in
                        ' GetDataSet with parameters.
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    ' For a mixed call with @fldOperatorName = "Op%" and @fldOperatorActive =
                    ' True, the clause is "WHERE [fldOperatorName] LIKE @fldOperatorName AND
                    ' [fldOperatorActive] = @fldOperatorActive".
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsOperator As New clsDsOperator

                        sdaAdapter.Fill(dsOperator, "Operator")
                        Return dsOperator
                    End Using
                End Using
            Catch ExThreadAbort As Threading.ThreadAbortException
                LogTrace.Exception(ExThreadAbort)
                Throw
            Catch ex As Exception
                LogTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' -----------------------------------------------------------------------------
    ''' 
    ''' <summary>
    ''' Useful when retrieving sorted data based on a Search Object.
    ''' </summary>
    ''' <remarks>
    ''' Performs similarly to the GetDataSetLike method with ORDER BY specified.
    ''' </remarks>
    ''' <param name="strOrderBy">The ORDER BY clause.</param>
    ''' <param name="scConnection">An open SqlConnection object.</param>
    ''' <param name="aspParams">A collection of SqlParameter objects</param>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsOperator

        Using LogTrace As New TraceObject()
            Try
                ' The ORDER BY check comes first, so an invalid clause is rejected before the
                ' filter is built and before the database is touched.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause.")
                End If

                Dim strSQL As String


                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], " & _
                            "[fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], " & _
                            "[fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                            "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] " & _
                            "FROM [Operator]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                spParam.ParameterName)
                    End If
                    ' The same type test as in GetDataSetLike decides between LIKE and "=" for
                    ' each parameter.
                    If TypeOf (spParam.Value) Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "]" & _
                                        " LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' The final statement has the shape SELECT ... FROM [Operator], then the optional
                ' WHERE from the loop, then ORDER BY with either the checked clause or (SELECT
                ' NULL).
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Because of the LIKE branch, a string value such as "Op%" reaches the server
                    ' as a parameter, and the server applies the wildcard.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsOperator As New clsDsOperator

                        sdaAdapter.Fill(dsOperator, "Operator")
                        Return dsOperator
                    End Using
                End Using
            Catch ExThreadAbort As Threading.ThreadAbortException
                LogTrace.Exception(ExThreadAbort)
                Throw
            Catch ex As Exception
                LogTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' -----------------------------------------------------------------------------
    ''' 
    ''' <summary>
    ''' Performs in a similar way as the whole-table equivalent.
    ''' </summary>
    ''' <remarks>
    ''' Filters on the primary key and fills the dataset.
    ''' </remarks>
    ''' <param name="scConnection">An open SQlConnection object.</param>
    ''' <param name="shtfldOperatorCode">Primary key field of short datatype.</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal shtfldOperatorCode As Short) As clsDsOperator

        Using LogTrace As New TraceObject()
            Try
                Dim strSQL As String
                ' The WHERE clause on fldOperatorCode is fixed. A code with no matching row gives
                ' an empty Operator table, not an exception.
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], " & _
                            "[fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], " & _
                            "[fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                            "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] " & _
                            "FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers SqlDbType.SmallInt from the Short argument, and the
                    ' parameter name matches the placeholder in the text exactly.
                    scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsOperator As New clsDsOperator

                        sdaAdapter.Fill(dsOperator, "Operator")
                        Return dsOperator
                    End Using
                End Using
            Catch ExThreadAbort As Threading.ThreadAbortException
                LogTrace.Exception(ExThreadAbort)
                Throw
            Catch ex As Exception
                LogTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters on fldOperatorCode, as GetDataSet does with a Short key, and appends the checked
    ''' ORDER BY clause, or (SELECT NULL) when strOrderBy is Nothing or empty.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal shtfldOperatorCode As Short) As clsDsOperator

        Using LogTrace As New TraceObject()
            Try
                ' This is validated the same way as in the other Sort methods. The key is not
                ' involved in the check.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause.")
                End If

                Dim strSQL As String
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], " & _
                            "[fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], " & _
                            "[fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                            "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] " & _
                            "FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The key is bound after the text is built, so the ORDER BY text and the key
                    ' value reach the server by separate routes.
                    scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsOperator As New clsDsOperator

                        sdaAdapter.Fill(dsOperator, "Operator")
                        Return dsOperator
                    End Using
                End Using
            Catch ExThreadAbort As Threading.ThreadAbortException
                LogTrace.Exception(ExThreadAbort)
                Throw
            Catch ex As Exception
                LogTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

#Region " GetRecord Methods "

    ''' -----------------------------------------------------------------------------
    ''' 
    ''' <param name="scConnection">An active, valid SqlConnection object</param>
    ''' <param name="shtfldOperatorCode">Primary key field of short datatype.</param>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal shtfldOperatorCode As Short) As clsDsOperator

        Using LogTrace As New TraceObject()
            Try
                Dim strSQL As String
                ' This is the same single-code query as GetDataSet with a Short key. On failure,
                ' the wrapped message names GetRecord.
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], " & _
                            "[fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], " & _
                            "[fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                            "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] " & _
                            "FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsOperator As New clsDsOperator

                        sdaAdapter.Fill(dsOperator, "Operator")
                        Return dsOperator
                    End Using
                End Using
            Catch ExThreadAbort As Threading.ThreadAbortException
                LogTrace.Exception(ExThreadAbort)
                Throw
            Catch ex As Exception
                LogTrace.Exception(ex)
                ' The prefix "clsDbOperator.GetRecord" lets log entries from these methods be told
                ' apart from the GetDataSet family.
                Throw New ApplicationException("clsDbOperator.GetRecord: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the same equality filter as the parameter overload of GetDataSet and returns the full
    ''' dataset, so every matching row comes back. Failures are reported under GetRecord.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsOperator

        Using LogTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], " & _
                            "[fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], " & _
                            "[fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                            "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] " & _
                            "FROM [Operator]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' For example, "@fldOperatorDomainUser" becomes "[fldOperatorDomainUser] =
                    ' @fldOperatorDomainUser". All conditions must hold, because they are joined
                    ' with AND.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsOperator As New clsDsOperator

                        sdaAdapter.Fill(dsOperator, "Operator")
                        Return dsOperator
                    End Using
                End Using
            Catch ExThreadAbort As Threading.ThreadAbortException
                LogTrace.Exception(ExThreadAbort)
                Throw
            Catch ex As Exception
                LogTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetRecord: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the filter of GetDataSetLike, LIKE for String values and "=" for others, and reports
    ''' failures under GetRecord.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsOperator

        Using LogTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], " & _
                            "[fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], " & _
                            "[fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                            "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] " & _
                            "FROM [Operator]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                spParam.ParameterName)
                    End If
                    ' Only a String value switches the condition to LIKE. Nothing or DBNull.Value
                    ' stays on "=".
                    If TypeOf (spParam.Value) Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "]" & _
                                        " LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsOperator As New clsDsOperator

                        sdaAdapter.Fill(dsOperator, "Operator")
                        Return dsOperator
                    End Using
                End Using
            Catch ExThreadAbort As Threading.ThreadAbortException
                LogTrace.Exception(ExThreadAbort)
                Throw
            Catch ex As Exception
                LogTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetRecord: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

#Region " GetDataRow Methods "

    ''' <summary>
    ''' Returns the first row of the Operator table, read through the caller's transaction, or
    ''' Nothing when the table is empty.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrOperator

        Using LogTrace As New TraceObject()
            ' drOperator is declared outside the Try so the Return after End Try can see it. It
            ' stays Nothing unless a row is found.
            Dim drOperator As clsDrOperator = Nothing
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], " & _
                            "[fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], " & _
                            "[fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                            "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] " & _
                            "FROM [Operator]"

                ' Passing stTransaction lets this read run on a connection that has an open local
                ' transaction. SqlClient will not execute a command on such a connection unless
                ' the command's Transaction is set to that transaction. Nothing is accepted when
                ' no transaction is open.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using Dt As New clsDtOperator
                            ' Fill loads the typed table directly instead of a dataset, so its
                            ' rows can be cast to clsDrOperator.
                            sdaAdapter.Fill(Dt)
                            ' The query has no ORDER BY, so which row comes first is up to the
                            ' server.
                            If Dt.Rows.Count > 0 Then
                                drOperator = CType(Dt.Rows.Item(0), clsDrOperator)
                            End If
                        End Using
                    End Using
                End Using
            Catch ExThreadAbort As Threading.ThreadAbortException
                LogTrace.Exception(ExThreadAbort)
                Throw
            Catch ex As Exception
                LogTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataRow: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
            ' drOperator is either the first row found or Nothing. Exceptions never reach this
            ' line, because both Catch blocks rethrow.
            Return drOperator
        End Using
    End Function

    ''' <summary>
    ''' Builds the equality filter of the parameter overload of GetDataSet, runs it through the
    ''' caller's transaction and returns only the first matching row, or Nothing when none match.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrOperator

        Using LogTrace As New TraceObject()
            ' drOperator is kept outside the Try for the Return after End Try. It stays Nothing on
            ' an empty result.
            Dim drOperator As clsDrOperator = Nothing
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], " & _
                            "[fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], " & _
                            "[fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                            "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] " & _
                            "FROM [Operator]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                spParam.ParameterName)
                    End If

                    ' For example, "@fldOperatorBarcode" gives "[OperatorBarcode]" only if the
                    ' caller names the parameter after the actual column. The column name is taken
                    ' from the parameter name with no other mapping.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The command is already tied to stTransaction, so the filter values are read
                    ' with the same transaction as the caller's other work.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using Dt As New clsDtOperator
                            sdaAdapter.Fill(Dt)
                            ' With several matches, the first row the server returns is kept and
                            ' the rest are dropped. With no match, drOperator stays Nothing.
                            If Dt.Rows.Count > 0 Then
                                drOperator = CType(Dt.Rows.Item(0), clsDrOperator)
                            End If
                        End Using
                    End Using
                End Using
            Catch ExThreadAbort As Threading.ThreadAbortException
                LogTrace.Exception(ExThreadAbort)
                Throw
            Catch ex As Exception
                LogTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataRow: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
            ' Callers have to test for Nothing, because an empty or unmatched result is not an
            ' error here.
            Return drOperator
        End Using
    End Function

#End Region

End Class
