Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Collections.Generic

Partial Public NotInheritable Class clsDbTransactionState

    ''' <summary>
    ''' Fills the <see cref="TransactionState"/> DataSet with matching records that are in the Database.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to store the returned values.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to the database.</param>
    ''' <param name="aspParams">One or more <see cref="SqlParameter"/> objects to use for filtering. If a parameter specifies a string value, the column will be matched using a LIKE condition; otherwise a direct equality comparison will occur.</param>
    ''' <exception cref="ApplicationException">Thrown if an exception occurs during database interaction.</exception>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())
        Using TO_Trace As New TraceObject
            Try
                Dim strStoredProcedureName As String
                Dim asColumns As New List(Of String)

                strStoredProcedureName = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' This is thrown inside the Try, so the caller receives it wrapped by the
                        ' catch below, with this text appended to the general retrieval message.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Only a String value produces LIKE, so any wildcard such as % must be inside
                    ' the value itself. Any other value type, including Nothing, produces an
                    ' equality test.
                    If TypeOf spParam.Value Is String Then
                        ' The parameter name doubles as the column name, so each parameter must be
                        ' named "@" plus its column. For example,
                        ' "@fldTransactionStateDescription" with the value "A%" becomes
                        ' "[fldTransactionStateDescription] LIKE @fldTransactionStateDescription".
                        ' Trim removes every leading and trailing "@".
                        asColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' With no parameters, no WHERE clause is added and every row is returned.
                If asColumns.Count > 0 Then
                    strStoredProcedureName &= " WHERE " & Join(asColumns.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strStoredProcedureName, scConnection)
                    ' The value is in seconds.
                    scCommand.CommandTimeout = 60
                    ' A SqlParameter can belong to only one parameter collection at a time, so
                    ' these parameter objects cannot be added to another command while this one
                    ' holds them.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        ' The adapter opens a closed connection and closes it again afterwards,
                        ' but leaves an already open connection open. Rows are added to any
                        ' existing "TransactionState" table in the data set rather than replacing
                        ' it.
                        daDataAdapter.Fill(dsDataSet, "TransactionState")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                ' A ThreadAbortException is rethrown unchanged so that it keeps its own type and
                ' is not wrapped as an ApplicationException.
                TO_Trace.Exception(tae)
                Throw
            Catch ex As Exception
                TO_Trace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Sub ' FillLike

    ''' <summary>
    ''' Fills the <see cref="TransactionState"/> DataSet with matching records that are in the Database.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to store the returned values.</param>
    ''' <param name="strOrderBy">A <see cref="String"/> containing the column(s) to sort by.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to the database.</param>
    ''' <param name="aspParams">One or more <see cref="SqlParameter"/> objects to use for filtering. If a parameter specifies a string value, the column will be matched using a LIKE condition; otherwise a direct equality comparison will occur.</param>
    ''' <exception cref="ApplicationException">Thrown if an exception occurs during database interaction.</exception>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())
        Using TO_Trace As New TraceObject
            Try
                Dim strStoredProcedureName As String
                Dim asColumns As New List(Of String)

                strStoredProcedureName = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    If TypeOf spParam.Value Is String Then
                        asColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asColumns.Count > 0 Then
                    strStoredProcedureName &= " WHERE " & Join(asColumns.ToArray, " AND ")
                End If
                ' The sort text is concatenated into the SQL because it cannot be passed as a
                ' parameter. The pattern therefore allows only word characters, whitespace, square
                ' brackets, commas and dots: "[fldTransactionStateDescription] DESC,
                ' fldTransactionStateID" passes, while quotes, semicolons, hyphens and parentheses
                ' are rejected.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' ORDER BY is appended after any WHERE clause, which is the order SQL requires.
                If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then
                    strStoredProcedureName = strStoredProcedureName & " ORDER BY " & strOrderBy
                End If

                Using scCommand As New SqlCommand(strStoredProcedureName, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "TransactionState")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                TO_Trace.Exception(tae)
                Throw
            Catch ex As Exception
                TO_Trace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Sub ' FillLikeSort

    ''' <summary>
    ''' Fills the <see cref="TransactionState"/> DataSet with a matching record that is in the Database.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to store the returned values.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to the database.</param>
    ''' <param name="lngfldTransactionStateID">A <see cref="Long"/> containing the value for the record to return.</param>
    ''' <exception cref="ApplicationException">Thrown if an exception occurs during database interaction.</exception>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal lngfldTransactionStateID As Long)
        Using TO_Trace As New TraceObject
            Try
                Dim strStoredProcedureName As String

                strStoredProcedureName = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState] WHERE [fldTransactionStateID] = @fldTransactionStateID"

                Using scCommand As New SqlCommand(strStoredProcedureName, scConnection)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers bigint from the Long. An ID with no matching row adds
                    ' nothing to the table and raises no error.
                    scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "TransactionState")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                TO_Trace.Exception(tae)
                Throw
            Catch ex As Exception
                TO_Trace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Sub ' Fill

    ''' <summary>
    ''' Fills the <see cref="TransactionState"/> DataSet with a matching record that is in the Database.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to store the returned values.</param>
    ''' <param name="strOrderBy">A <see cref="String"/> containing the column(s) to sort by.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to the database.</param>
    ''' <param name="lngfldTransactionStateID">A <see cref="Long"/> containing the value for the record to return.</param>
    ''' <exception cref="ApplicationException">Thrown if an exception occurs during database interaction.</exception>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldTransactionStateID As Long)
        Using TO_Trace As New TraceObject
            Try
                Dim strStoredProcedureName As String

                ' This check runs before the SQL text is built, because the sort string is
                ' concatenated into the statement.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                strStoredProcedureName = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState] WHERE [fldTransactionStateID] = @fldTransactionStateID"
                If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then
                    strStoredProcedureName = strStoredProcedureName & " ORDER BY " & strOrderBy
                End If

                Using scCommand As New SqlCommand(strStoredProcedureName, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "TransactionState")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                TO_Trace.Exception(tae)
                Throw
            Catch ex As Exception
                TO_Trace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Sub ' FillSort

    ''' <summary>
    ''' Fills the <see cref="TransactionState"/> DataSet with matching records that are in the Database.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to store the returned values.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to the database.</param>
    ''' <param name="stTransaction">The <see cref="SqlTransaction"/>.</param>
    ''' <exception cref="ApplicationException">Thrown if an exception occurs during database interaction.</exception>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using TO_Trace As New TraceObject
            Try
                Dim strStoredProcedureName As String

                strStoredProcedureName = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"

                ' The command must carry stTransaction, and that transaction must belong to
                ' scConnection. While a local transaction is pending on the connection, SqlClient
                ' rejects commands that lack it, which is why these overloads exist alongside the
                ' ones without a transaction.
                Using scCommand As New SqlCommand(strStoredProcedureName, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "TransactionState")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                TO_Trace.Exception(tae)
                Throw
            Catch ex As Exception
                TO_Trace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Sub ' Fill

    ''' <summary>
    ''' Fills the <see cref="TransactionState"/> DataSet with matching records that are in the Database.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to store the returned values.</param>
    ''' <param name="strOrderBy">A <see cref="String"/> containing the column(s) to sort by.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to the database.</param>
    ''' <param name="stTransaction">The <see cref="SqlTransaction"/>.</param>
    ''' <exception cref="ApplicationException">Thrown if an exception occurs during database interaction.</exception>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using TO_Trace As New TraceObject
            Try
                Dim strStoredProcedureName As String

                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' Without a WHERE clause, every row is returned in the requested order.
                strStoredProcedureName = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
                If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then
                    strStoredProcedureName = strStoredProcedureName & " ORDER BY " & strOrderBy
                End If

                Using scCommand As New SqlCommand(strStoredProcedureName, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "TransactionState")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                TO_Trace.Exception(tae)
                Throw
            Catch ex As Exception
                TO_Trace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Sub ' FillSort

    ''' <summary>
    ''' Fills the <see cref="TransactionState"/> DataSet with matching records that are in the Database.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to store the returned values.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to the database.</param>
    ''' <param name="stTransaction">The <see cref="SqlTransaction"/>.</param>
    ''' <param name="aspParams">One or more <see cref="SqlParameter"/> objects to use for filtering. Direct equality comparison will occur.</param>
    ''' <exception cref="ApplicationException">Thrown if an exception occurs during database interaction.</exception>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
        Using TO_Trace As New TraceObject
            Try
                Dim strStoredProcedureName As String
                Dim asColumns As New List(Of String)

                strStoredProcedureName = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Unlike FillLike, string values are compared with "=" here, so a % in the
                    ' value is matched literally rather than as a wildcard.
                    asColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters, every row is returned within the transaction.
                If asColumns.Count > 0 Then
                    strStoredProcedureName &= " WHERE " & Join(asColumns.ToArray, " AND ")
                End If

                ' The transaction must belong to scConnection, and the command is enlisted in it
                ' so that the read sees the transaction's own uncommitted changes.
                Using scCommand As New SqlCommand(strStoredProcedureName, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "TransactionState")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                TO_Trace.Exception(tae)
                Throw
            Catch ex As Exception
                TO_Trace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Sub ' Fill

    ''' <summary>
    ''' Fills the <see cref="TransactionState"/> DataSet with matching records that are in the Database.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to store the returned values.</param>
    ''' <param name="strOrderBy">A <see cref="String"/> containing the column(s) to sort by.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to the database.</param>
    ''' <param name="stTransaction">The <see cref="SqlTransaction"/>.</param>
    ''' <param name="aspParams">One or more <see cref="SqlParameter"/> objects to use for filtering. Direct equality comparison will occur.</param>
    ''' <exception cref="ApplicationException">Thrown if an exception occurs during database interaction.</exception>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
        Using TO_Trace As New TraceObject
            Try
                Dim strStoredProcedureName As String
                Dim asColumns As New List(Of String)

                strStoredProcedureName = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Every value, strings included, is compared for equality.
                    asColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If asColumns.Count > 0 Then
                    strStoredProcedureName &= " WHERE " & Join(asColumns.ToArray, " AND ")
                End If
                ' The sort text is validated after the filter is built but before it is
                ' concatenated into the statement.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then
                    strStoredProcedureName = strStoredProcedureName & " ORDER BY " & strOrderBy
                End If

                Using scCommand As New SqlCommand(strStoredProcedureName, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "TransactionState")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                TO_Trace.Exception(tae)
                Throw
            Catch ex As Exception
                TO_Trace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Sub ' FillSort

    ''' <summary>
    ''' Fills the <see cref="TransactionState"/> DataSet with matching records that are in the Database.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to store the returned values.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to the database.</param>
    ''' <param name="stTransaction">The <see cref="SqlTransaction"/>.</param>
    ''' <param name="aspParams">One or more <see cref="SqlParameter"/> objects to use for filtering. If a parameter specifies a string value, the column will be matched using a LIKE condition; otherwise a direct equality comparison will occur.</param>
    ''' <exception cref="ApplicationException">Thrown if an exception occurs during database interaction.</exception>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
        Using TO_Trace As New TraceObject
            Try
                Dim strStoredProcedureName As String
                Dim asColumns As New List(Of String)

                strStoredProcedureName = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' String values use LIKE here as well, now inside the caller's transaction.
                    If TypeOf spParam.Value Is String Then
                        asColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If asColumns.Count > 0 Then
                    strStoredProcedureName &= " WHERE " & Join(asColumns.ToArray, " AND ")
                End If

                ' The command runs inside stTransaction, which must belong to scConnection.
                Using scCommand As New SqlCommand(strStoredProcedureName, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "TransactionState")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                TO_Trace.Exception(tae)
                Throw
            Catch ex As Exception
                TO_Trace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Sub ' FillLike

    ''' <summary>
    ''' Fills the <see cref="TransactionState"/> DataSet with matching records that are in the Database.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to store the returned values.</param>
    ''' <param name="strOrderBy">A <see cref="String"/> containing the column(s) to sort by.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to the database.</param>
    ''' <param name="stTransaction">The <see cref="SqlTransaction"/>.</param>
    ''' <param name="aspParams">One or more <see cref="SqlParameter"/> objects to use for filtering. If a parameter specifies a string value, the column will be matched using a LIKE condition; otherwise a direct equality comparison will occur.</param>
    ''' <exception cref="ApplicationException">Thrown if an exception occurs during database interaction.</exception>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
        Using TO_Trace As New TraceObject
            Try
                Dim strStoredProcedureName As String
                Dim asColumns As New List(Of String)

                strStoredProcedureName = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' String values are matched with LIKE and any other value with "=", as in the
                    ' overloads without a transaction.
                    If TypeOf spParam.Value Is String Then
                        asColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asColumns.Count > 0 Then
                    strStoredProcedureName &= " WHERE " & Join(asColumns.ToArray, " AND ")
                End If
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then
                    strStoredProcedureName = strStoredProcedureName & " ORDER BY " & strOrderBy
                End If

                Using scCommand As New SqlCommand(strStoredProcedureName, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "TransactionState")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                TO_Trace.Exception(tae)
                Throw
            Catch ex As Exception
                TO_Trace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Sub ' FillLikeSort

    ''' <summary>
    ''' Fills the <see cref="TransactionState"/> DataSet with a matching record that is in the Database.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to store the returned values.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to the database.</param>
    ''' <param name="stTransaction">The <see cref="SqlTransaction"/>.</param>
    ''' <param name="lngfldTransactionStateID">A <see cref="Long"/> containing the value for the record to return.</param>
    ''' <exception cref="ApplicationException">Thrown if an exception occurs during database interaction.</exception>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldTransactionStateID As Long)
        Using TO_Trace As New TraceObject
            Try
                Dim strStoredProcedureName As String

                strStoredProcedureName = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState] WHERE [fldTransactionStateID] = @fldTransactionStateID"

                ' The transaction must belong to scConnection. An ID that matches nothing adds no
                ' rows and raises no error.
                Using scCommand As New SqlCommand(strStoredProcedureName, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "TransactionState")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                TO_Trace.Exception(tae)
                Throw
            Catch ex As Exception
                TO_Trace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Sub ' Fill

    ''' <summary>
    ''' Deletes a record from the TransactionState Database table.
    ''' </summary>
    ''' <param name="lngfldTransactionStateID">A <see cref="Long"/> containing the value for the record to delete.</param>
    ''' <exception cref="ApplicationException">Thrown if an exception occurs during database interaction.</exception>
    Friend Shared Sub Delete(ByVal lngfldTransactionStateID As Long)
        Using TO_Trace As New TraceObject
            Try
                Dim strStoredProcedureName As String

                strStoredProcedureName = "DELETE FROM [TransactionState] WHERE [fldTransactionStateID] = @fldTransactionStateID"

                ' This overload opens its own connection from g_strConnectionString, so the delete
                ' runs outside any connection or transaction the caller holds.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strStoredProcedureName, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
                        ' An ID with no matching row affects no rows and raises no error; the
                        ' returned row count is discarded.
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch tae As ThreadAbortException
                TO_Trace.Exception(tae)
                Throw
            Catch ex As Exception
                TO_Trace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Delete: Error deleting data from table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Sub ' Delete

    ''' <summary>
    ''' Deletes a record from the TransactionState Database table.
    ''' </summary>
    ''' <param name="aspParams">One or more <see cref="SqlParameter"/> objects to use for filtering. Direct equality comparison will occur.</param>
    ''' <exception cref="ApplicationException">Thrown if an exception occurs during database interaction.</exception>
    Friend Shared Sub Delete(ByVal ParamArray aspParams As SqlParameter())
        Using TO_Trace As New TraceObject
            Try
                Dim strStoredProcedureName As String
                Dim asColumns As New List(Of String)

                strStoredProcedureName = "DELETE FROM [TransactionState]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is opened before the parameter names are checked, so an
                    ' invalid name is only rejected after a connection has been opened.
                    scConnection.Open()

                    For Each spParam As SqlParameter In aspParams
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If

                        ' The parameter name doubles as the column name, and every value is
                        ' compared for equality.
                        asColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    Next
                    ' With no parameters, no WHERE clause is added, so the statement deletes every
                    ' row in the table.
                    If asColumns.Count > 0 Then
                        strStoredProcedureName &= " WHERE " & Join(asColumns.ToArray, " AND ")
                    End If

                    Using scCommand As New SqlCommand(strStoredProcedureName, scConnection)
                        scCommand.CommandTimeout = 60
                        ' These parameter objects stay in this command's collection, so they
                        ' cannot be added to another command while it holds them.
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch tae As ThreadAbortException
                TO_Trace.Exception(tae)
                Throw
            Catch ex As Exception
                TO_Trace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Delete: Error deleting data from table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Sub ' Delete

    ''' <summary>
    ''' Deletes a record from the TransactionState Database table.
    ''' </summary>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to the database.</param>
    ''' <param name="lngfldTransactionStateID">A <see cref="Long"/> containing the value for the record to delete.</param>
    ''' <exception cref="ApplicationException">Thrown if an exception occurs during database interaction.</exception>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal lngfldTransactionStateID As Long)
        Using TO_Trace As New TraceObject
            Try
                Dim strStoredProcedureName As String

                strStoredProcedureName = "DELETE FROM [TransactionState] WHERE [fldTransactionStateID] = @fldTransactionStateID"

                ' The caller's connection must already be open, because ExecuteNonQuery does not
                ' open it the way the adapter does. The connection is left open for the caller.
                Using scCommand As New SqlCommand(strStoredProcedureName, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
                    ' A missing ID affects no rows and raises no error.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch tae As ThreadAbortException
                TO_Trace.Exception(tae)
                Throw
            Catch ex As Exception
                TO_Trace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Delete: Error deleting data from table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Sub ' Delete

    ''' <summary>
    ''' Deletes a record from the TransactionState Database table.
    ''' </summary>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to the database.</param>
    ''' <param name="aspParams">One or more <see cref="SqlParameter"/> objects to use for filtering. Direct equality comparison will occur.</param>
    ''' <exception cref="ApplicationException">Thrown if an exception occurs during database interaction.</exception>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())
        Using TO_Trace As New TraceObject
            Try
                Dim strStoredProcedureName As String
                Dim asColumns As New List(Of String)

                strStoredProcedureName = "DELETE FROM [TransactionState]"

                ' The parameter names are validated before any statement is run, and the caller's
                ' connection must already be open.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    asColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters, the statement deletes every row in the table on the caller's
                ' connection.
                If asColumns.Count > 0 Then
                    strStoredProcedureName &= " WHERE " & Join(asColumns.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strStoredProcedureName, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch tae As ThreadAbortException
                TO_Trace.Exception(tae)
                Throw
            Catch ex As Exception
                TO_Trace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Delete: Error deleting data from table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Sub ' Delete

    ''' <summary>
    ''' Deletes a record from the TransactionState Database table.
    ''' </summary>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to the database.</param>
    ''' <param name="stTransaction">The <see cref="SqlTransaction"/>.</param>
    ''' <param name="lngfldTransactionStateID">A <see cref="Long"/> containing the value for the record to delete.</param>
    ''' <exception cref="ApplicationException">Thrown if an exception occurs during database interaction.</exception>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldTransactionStateID As Long)
        Using TO_Trace As New TraceObject
            Try
                Dim strStoredProcedureName As String

                strStoredProcedureName = "DELETE FROM [TransactionState] WHERE [fldTransactionStateID] = @fldTransactionStateID"

                ' The connection must be open and the transaction must belong to it. The delete is
                ' committed or rolled back together with the rest of stTransaction.
                Using scCommand As New SqlCommand(strStoredProcedureName, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch tae As ThreadAbortException
                TO_Trace.Exception(tae)
                Throw
            Catch ex As Exception
                TO_Trace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Delete: Error deleting data from table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Sub ' Delete

End Class ' clsDbTransactionState
