Option Explicit On
Option Compare Binary

Imports System.Data
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosReceiptOptions

#Region " Private Methods "

    ''' <summary>
    ''' Loads data from the PosReceiptOptions table based on the specifed query parameters, orders it by 
    ''' the specified columns and returns the results in a dataset.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to fill the data with the results.</param>
    ''' <param name="strOrderBy">The SQL order by clause.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to use when querying the database.</param>
    ''' <param name="aspParams">An array of parameters used to specify query search criteria (joins by AND).</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using toTrace As New TraceObject()

            Try

                Dim asConditions As New List(Of String)
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] " & _
                    "FROM [PosReceiptOptions]"

                For Each tpParam As SqlParameter In aspParams
                    ' The check runs inside the Try, so this ApplicationException reaches the
                    ' caller wrapped in the outer one with the "clsDbPosReceiptOptions.Fill:"
                    ' prefix.
                    If Not tpParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & tpParam.ParameterName)
                    ' The parameter name doubles as the column name, so "@ReceiptName" becomes
                    ' "[ReceiptName] = @ReceiptName". Trim removes every '@' at either end, so the
                    ' text after '@' must be an exact column of PosReceiptOptions.
                    asConditions.Add("[" & tpParam.ParameterName.Trim("@"c) & "] = " & tpParam.ParameterName)
                Next tpParam

                ' Conditions are joined with AND in argument order. With no parameters no WHERE is
                ' added and every row is loaded. With @ReceiptName and @ReceiptOptionSortOrder the
                ' clause reads "WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionSortOrder] =
                ' @ReceiptOptionSortOrder".
                If asConditions.Count > 0 Then strQuery &= " WHERE " & Join(asConditions.ToArray, " AND ")
                ' strOrderBy is appended verbatim as SQL text, not passed as a parameter, so it
                ' must be a valid ORDER BY list.
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCmd As New SqlCommand(strQuery, scConnection)
                    ' Measured in seconds; the SqlCommand default is 30.
                    scCmd.CommandTimeout = 60
                    ' ADO.NET rejects a SqlParameter that another command's collection already
                    ' holds. Each call therefore needs parameter objects that are not attached to
                    ' another command.
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdAdapter As New SqlDataAdapter(scCmd)
                        ' The adapter opens scConnection if it is closed and closes it again
                        ' afterwards; an open connection is left open. Rows are appended to the
                        ' "PosReceiptOptions" table of dsDataSet. Repeated fills duplicate rows
                        ' unless that table has a primary key, in which case matching rows are
                        ' refreshed.
                        sdAdapter.Fill(dsDataSet, "PosReceiptOptions")
                    End Using 'sdAdapter
                End Using 'scCmd

            Catch oEx As Threading.ThreadAbortException

                ' This clause must stay above the general Exception clause, which would otherwise
                ' catch the abort and wrap it. A bare Throw rethrows it unwrapped with its
                ' original stack.
                toTrace.Exception(oEx)
                Throw
                'Do not log this exception

            Catch oEx As Exception

                toTrace.Exception(oEx)

                ' Every other failure surfaces as ApplicationException with the original as
                ' InnerException, so callers catch one type. Every fill method uses the "Fill"
                ' prefix in this message.
                Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & oEx.Message, oEx)

            End Try

        End Using 'toTrace

    End Sub

    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using toTrace As New TraceObject()

            Try

                Dim asConditions As New List(Of String)
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] " & _
                    "FROM [PosReceiptOptions]"

                For Each tpParam As SqlParameter In aspParams
                    If Not tpParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & tpParam.ParameterName)
                    ' The branch tests the runtime type of Value, not SqlDbType. Non-String
                    ' values, including Nothing and DBNull, get "=" even when the parameter is
                    ' typed as text.
                    If TypeOf tpParam.Value Is String Then
                        asConditions.Add("[" & tpParam.ParameterName.Trim("@"c) & "] LIKE " & tpParam.ParameterName)
                    Else
                        asConditions.Add("[" & tpParam.ParameterName.Trim("@"c) & "] = " & tpParam.ParameterName)
                    End If
                Next tpParam

                If asConditions.Count > 0 Then strQuery &= " WHERE " & Join(asConditions.ToArray, " AND ")

                Using scCmd As New SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdAdapter As New SqlDataAdapter(scCmd)
                        sdAdapter.Fill(dsDataSet, "PosReceiptOptions")
                    End Using 'sdAdapter
                End Using 'scCmd

            Catch oEx As Threading.ThreadAbortException

                toTrace.Exception(oEx)
                Throw
                'Do not log this exception

            Catch oEx As Exception

                toTrace.Exception(oEx)

                Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & oEx.Message, oEx)

            End Try

        End Using 'toTrace

    End Sub

    ''' <summary>
    ''' FillLike plus an ORDER BY. strOrderBy follows the same rules as in FillSort.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using toTrace As New TraceObject()

            Try

                Dim asConditions As New List(Of String)
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] " & _
                    "FROM [PosReceiptOptions]"

                For Each tpParam As SqlParameter In aspParams
                    If Not tpParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & tpParam.ParameterName)
                    If TypeOf tpParam.Value Is String Then
                        asConditions.Add("[" & tpParam.ParameterName.Trim("@"c) & "] LIKE " & tpParam.ParameterName)
                    Else
                        asConditions.Add("[" & tpParam.ParameterName.Trim("@"c) & "] = " & tpParam.ParameterName)
                    End If
                Next tpParam

                If asConditions.Count > 0 Then strQuery &= " WHERE " & Join(asConditions.ToArray, " AND ")
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCmd As New SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdAdapter As New SqlDataAdapter(scCmd)
                        sdAdapter.Fill(dsDataSet, "PosReceiptOptions")
                    End Using 'sdAdapter
                End Using 'scCmd

            Catch oEx As Threading.ThreadAbortException

                toTrace.Exception(oEx)
                Throw
                'Do not log this exception

            Catch oEx As Exception

                toTrace.Exception(oEx)

                Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & oEx.Message, oEx)

            End Try

        End Using 'toTrace

    End Sub

#End Region 'Private Methods

#Region " Friend Methods "

#Region " Fill Methods"

    ''' <summary>
    ''' Loads data from the PosReceiptOptions table based on the specifed search criteria and returns the results in a dataset.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to fill the data with the results.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to use when querying the database.</param>
    ''' <exception cref="ApplicationException">An exception was thrown querying the database.</exception>
    Friend Shared Sub Fill( _
        ByVal dsDataSet As DataSet, _
        ByVal scConnection As SqlConnection, _
        ByVal strReceiptName As String, _
        ByVal strReceiptOptionName As String)

        Using toTrace As New TraceObject()

            Try

                ' Both columns are matched exactly. Whether case matters follows the column
                ' collation on the server, not Option Compare Binary, which affects only
                ' comparisons made in VB.
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] " & _
                    "FROM [PosReceiptOptions] " & _
                    "WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"

                Using scCmd As New SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    ' AddWithValue infers NVarChar from the String. A Nothing argument leaves the
                    ' parameter without a value, so the server rejects the query and the error
                    ' arrives wrapped in ApplicationException.
                    scCmd.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                    scCmd.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
                    Using sdAdapter As New SqlDataAdapter(scCmd)
                        sdAdapter.Fill(dsDataSet, "PosReceiptOptions")
                    End Using 'sdAdapter
                End Using 'scCmd

            Catch oEx As Threading.ThreadAbortException

                toTrace.Exception(oEx)
                Throw
                'Do not log this exception

            Catch oEx As Exception

                toTrace.Exception(oEx)

                Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & oEx.Message, oEx)

            End Try

        End Using 'toTrace

    End Sub


    ''' <summary>
    ''' Loads data from the PosReceiptOptions table based on the specifed search criteria, orders the results and returns the results in a dataset.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to fill the data with the results.</param>
    ''' <param name="strOrderBy">The SQL order by statement.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to use when querying the database.</param>
    ''' <exception cref="ApplicationException">An exception was thrown querying the database.</exception>
    Friend Shared Sub FillSort( _
        ByVal dsDataSet As DataSet, _
        ByVal strOrderBy As String, _
        ByVal scConnection As SqlConnection, _
        ByVal strReceiptName As String, _
        ByVal strReceiptOptionName As String)

        Using toTrace As New TraceObject()

            Try

                ' Same exact filter as Fill by receipt and option name, with strOrderBy appended
                ' verbatim.
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] " & _
                    "FROM [PosReceiptOptions] " & _
                    "WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName " & _
                    "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCmd As New SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                    scCmd.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
                    Using sdAdapter As New SqlDataAdapter(scCmd)
                        sdAdapter.Fill(dsDataSet, "PosReceiptOptions")
                    End Using 'sdAdapter
                End Using 'scCmd

            Catch oEx As Threading.ThreadAbortException

                toTrace.Exception(oEx)
                Throw
                'Do not log this exception

            Catch oEx As Exception

                toTrace.Exception(oEx)

                Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & oEx.Message, oEx)

            End Try

        End Using 'toTrace

    End Sub


    ''' <summary>
    ''' Loads data from the PosReceiptOptions table and returns the results in a dataset.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to fill the data with the results.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to use when querying the database.</param>
    ''' <exception cref="ApplicationException">An exception was thrown querying the database.</exception>
    Friend Shared Sub Fill( _
        ByVal dsDataSet As DataSet, _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction)

        Using toTrace As New TraceObject()

            Try

                ' No WHERE clause, so every row is loaded, read inside stTransaction when one is
                ' given.
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] " & _
                    "FROM [PosReceiptOptions]"

                ' If scConnection has a pending local transaction, stTransaction must be that
                ' transaction, or SqlCommand throws. Nothing is accepted when no transaction is
                ' pending.
                Using scCmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    Using sdAdapter As New SqlDataAdapter(scCmd)
                        sdAdapter.Fill(dsDataSet, "PosReceiptOptions")
                    End Using 'sdAdapter
                End Using 'scCmd

            Catch oEx As Threading.ThreadAbortException

                toTrace.Exception(oEx)
                Throw
                'Do not log this exception

            Catch oEx As Exception

                toTrace.Exception(oEx)

                Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & oEx.Message, oEx)

            End Try

        End Using 'toTrace

    End Sub


    ''' <summary>
    ''' Loads data from the PosReceiptOptions table, orders it by the specified columns and returns the results in a dataset.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to fill the data with the results.</param>
    ''' <param name="strOrderBy">The SQL order by clause.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to use when querying the database.</param>
    ''' <exception cref="ApplicationException">An exception was thrown querying the database.</exception>
    Friend Shared Sub FillSort( _
        ByVal dsDataSet As DataSet, _
        ByVal strOrderBy As String, _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction)

        Using toTrace As New TraceObject()

            Try

                ' Every row, ordered by strOrderBy, which is appended verbatim as SQL text.
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] " & _
                    "FROM [PosReceiptOptions] " & _
                    "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    Using sdAdapter As New SqlDataAdapter(scCmd)
                        sdAdapter.Fill(dsDataSet, "PosReceiptOptions")
                    End Using 'sdAdapter
                End Using 'scCmd

            Catch oEx As Threading.ThreadAbortException

                toTrace.Exception(oEx)
                Throw
                'Do not log this exception

            Catch oEx As Exception

                toTrace.Exception(oEx)

                Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & oEx.Message, oEx)

            End Try

        End Using 'toTrace

    End Sub


    ''' <summary>
    ''' Loads data from the PosReceiptOptions table based on the specifed query parameters and returns the results in a dataset.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to fill the data with the results.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to use when querying the database.</param>
    ''' <param name="aspParams">An array of parameters used to specify query search criteria (joins by AND).</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

        Using toTrace As New TraceObject()

            Try

                ' Same condition building as the ParamArray FillSort, but the command also runs
                ' inside stTransaction.
                Dim asConditions As New List(Of String)
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] " & _
                    "FROM [PosReceiptOptions]"

                For Each tpParam As SqlParameter In aspParams
                    If Not tpParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & tpParam.ParameterName)
                    asConditions.Add("[" & tpParam.ParameterName.Trim("@"c) & "] = " & tpParam.ParameterName)
                Next tpParam

                If asConditions.Count > 0 Then strQuery &= " WHERE " & Join(asConditions.ToArray, " AND ")

                Using scCmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdAdapter As New SqlDataAdapter(scCmd)
                        sdAdapter.Fill(dsDataSet, "PosReceiptOptions")
                    End Using 'sdAdapter
                End Using 'scCmd

            Catch oEx As Threading.ThreadAbortException

                toTrace.Exception(oEx)
                Throw
                'Do not log this exception

            Catch oEx As Exception

                toTrace.Exception(oEx)

                Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & oEx.Message, oEx)

            End Try

        End Using 'toTrace

    End Sub

    ''' <summary>
    ''' Loads data from the PosReceiptOptions table based on the specifed query parameters, orders it by 
    ''' the specified columns and returns the results in a dataset.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to fill the data with the results.</param>
    ''' <param name="strOrderBy">The SQL order by clause.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to use when querying the database.</param>
    ''' <param name="aspParams">An array of parameters used to specify query search criteria (joins by AND).</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

        ' Parameter filter plus verbatim ORDER BY, run inside stTransaction; the '@' and
        ' column-name rules above apply.
        Using toTrace As New TraceObject()

            Try

                Dim asConditions As New List(Of String)
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] " & _
                    "FROM [PosReceiptOptions]"

                For Each tpParam As SqlParameter In aspParams
                    If Not tpParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & tpParam.ParameterName)
                    asConditions.Add("[" & tpParam.ParameterName.Trim("@"c) & "] = " & tpParam.ParameterName)
                Next tpParam

                If asConditions.Count > 0 Then strQuery &= " WHERE " & Join(asConditions.ToArray, " AND ")
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdAdapter As New SqlDataAdapter(scCmd)
                        sdAdapter.Fill(dsDataSet, "PosReceiptOptions")
                    End Using 'sdAdapter
                End Using 'scCmd

            Catch oEx As Threading.ThreadAbortException

                toTrace.Exception(oEx)
                Throw
                'Do not log this exception

            Catch oEx As Exception

                toTrace.Exception(oEx)

                Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & oEx.Message, oEx)

            End Try

        End Using 'toTrace

    End Sub

    ''' <summary>
    ''' Transaction variant of FillLike: String values use LIKE, all others use "=".
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

        Using toTrace As New TraceObject()

            Try

                Dim asConditions As New List(Of String)
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] " & _
                    "FROM [PosReceiptOptions]"

                For Each tpParam As SqlParameter In aspParams
                    If Not tpParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & tpParam.ParameterName)
                    If TypeOf tpParam.Value Is String Then
                        asConditions.Add("[" & tpParam.ParameterName.Trim("@"c) & "] LIKE " & tpParam.ParameterName)
                    Else
                        asConditions.Add("[" & tpParam.ParameterName.Trim("@"c) & "] = " & tpParam.ParameterName)
                    End If
                Next tpParam

                If asConditions.Count > 0 Then strQuery &= " WHERE " & Join(asConditions.ToArray, " AND ")

                Using scCmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdAdapter As New SqlDataAdapter(scCmd)
                        sdAdapter.Fill(dsDataSet, "PosReceiptOptions")
                    End Using 'sdAdapter
                End Using 'scCmd

            Catch oEx As Threading.ThreadAbortException

                toTrace.Exception(oEx)
                Throw
                'Do not log this exception

            Catch oEx As Exception

                toTrace.Exception(oEx)

                Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & oEx.Message, oEx)

            End Try

        End Using 'toTrace

    End Sub

    ''' <summary>
    ''' Transaction variant of FillLikeSort; the LIKE and ORDER BY rules above apply.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

        Using toTrace As New TraceObject()

            Try

                Dim asConditions As New List(Of String)
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] " & _
                    "FROM [PosReceiptOptions]"

                For Each tpParam As SqlParameter In aspParams
                    If Not tpParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & tpParam.ParameterName)
                    If TypeOf tpParam.Value Is String Then
                        asConditions.Add("[" & tpParam.ParameterName.Trim("@"c) & "] LIKE " & tpParam.ParameterName)
                    Else
                        asConditions.Add("[" & tpParam.ParameterName.Trim("@"c) & "] = " & tpParam.ParameterName)
                    End If
                Next tpParam

                If asConditions.Count > 0 Then strQuery &= " WHERE " & Join(asConditions.ToArray, " AND ")
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdAdapter As New SqlDataAdapter(scCmd)
                        sdAdapter.Fill(dsDataSet, "PosReceiptOptions")
                    End Using 'sdAdapter
                End Using 'scCmd

            Catch oEx As Threading.ThreadAbortException

                toTrace.Exception(oEx)
                Throw
                'Do not log this exception

            Catch oEx As Exception

                toTrace.Exception(oEx)

                Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & oEx.Message, oEx)

            End Try

        End Using 'toTrace

    End Sub

    ''' <summary>
    ''' Loads data from the PosReceiptOptions table based on the specifed search criteria and returns the results in a dataset.
    ''' </summary>
    ''' <param name="dsDataSet">The <see cref="DataSet"/> in which to fill the data with the results.</param>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to use when querying the database.</param>
    ''' <exception cref="ApplicationException">An exception was thrown querying the database.</exception>
    Friend Shared Sub Fill( _
        ByVal dsDataSet As DataSet, _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal strReceiptName As String, _
        ByVal strReceiptOptionName As String)

        Using toTrace As New TraceObject()

            Try

                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] " & _
                    "FROM [PosReceiptOptions] " & _
                    "WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"

                ' Transaction variant of the exact Fill by receipt and option name; stTransaction
                ' must match any transaction pending on scConnection.
                Using scCmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                    scCmd.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
                    Using sdAdapter As New SqlDataAdapter(scCmd)
                        sdAdapter.Fill(dsDataSet, "PosReceiptOptions")
                    End Using 'sdAdapter
                End Using 'scCmd

            Catch oEx As Threading.ThreadAbortException

                toTrace.Exception(oEx)
                Throw
                'Do not log this exception

            Catch oEx As Exception

                toTrace.Exception(oEx)

                Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & oEx.Message, oEx)

            End Try

        End Using 'toTrace

    End Sub

#End Region 'Fill Methods

#Region " Delete Methods "

    ''' <summary>
    ''' Deletes data from the PosReceiptOptions table based on the specified criteria.
    ''' </summary>
    ''' <exception cref="ApplicationException">An exception was thrown querying the database.</exception>
    Friend Shared Sub Delete( _
        ByVal strReceiptName As String, _
        ByVal strReceiptOptionName As String)

        Using toTrace As New TraceObject()

            Try

                Dim strQuery As String = "DELETE FROM [PosReceiptOptions] " & _
                    "WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"

                ' This overload opens its own connection from g_strConnectionString. The delete
                ' therefore runs outside any caller transaction and commits on its own.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCmd As New SqlCommand(strQuery, scConnection)
                        scCmd.CommandTimeout = 60
                        scCmd.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                        scCmd.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
                        ' The affected-row count is discarded, so deleting a key that does not
                        ' exist is not an error.
                        scCmd.ExecuteNonQuery()
                    End Using 'scCmd
                    scConnection.Close()
                End Using 'scConn

            Catch oEx As Threading.ThreadAbortException

                toTrace.Exception(oEx)
                Throw
                'Do not log this exception

            Catch oEx As Exception

                ' All failures except a thread abort, including a missing '@', surface as
                ' ApplicationException with the "Delete" prefix and the original as
                ' InnerException.
                toTrace.Exception(oEx)

                Throw New ApplicationException("clsDbPosReceiptOptions.Delete: Error deleting data from table ""PosReceiptOptions"": " & oEx.Message, oEx)

            End Try

        End Using 'toTrace

    End Sub

    ''' <summary>
    ''' Deletes data from the PosReceiptOptions table based on the specified search criteria.
    ''' </summary>
    ''' <param name="aspParams">An array of parameters used to specify query search criteria (joins by AND).</param>
    ''' <exception cref="ApplicationException">An exception was thrown querying the database.</exception>
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)

        Using toTrace As New TraceObject()

            Try

                Dim asConditions As New List(Of String)
                ' With no parameters the statement gets no WHERE clause and removes every row in
                ' PosReceiptOptions.
                Dim strQuery As String = "DELETE FROM [PosReceiptOptions]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Conditions are built after Open. A name without '@' throws while the
                    ' connection is open, and End Using still closes it.
                    For Each tpParam As SqlParameter In aspParams
                        If Not tpParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & tpParam.ParameterName)
                        asConditions.Add("[" & tpParam.ParameterName.Trim("@"c) & "] = " & tpParam.ParameterName)
                    Next tpParam

                    If asConditions.Count > 0 Then strQuery &= " WHERE " & Join(asConditions.ToArray, " AND ")

                    Using scCmd As New SqlCommand(strQuery, scConnection)
                        scCmd.CommandTimeout = 60
                        scCmd.Parameters.AddRange(aspParams)
                        scCmd.ExecuteNonQuery()
                    End Using 'scCmd
                    scConnection.Close()
                End Using 'scConn

            Catch oEx As Threading.ThreadAbortException

                toTrace.Exception(oEx)
                Throw
                'Do not log this exception

            Catch oEx As Exception

                toTrace.Exception(oEx)

                Throw New ApplicationException("clsDbPosReceiptOptions.Delete: Error deleting data from table ""PosReceiptOptions"": " & oEx.Message, oEx)

            End Try

        End Using 'toTrace

    End Sub

    ''' <summary>
    ''' Deletes data from the PosReceiptOptions table based on the specified criteria.
    ''' </summary>
    ''' <param name="scConnection">The <see cref="SqlConnection"/> to use when querying the database.</param>
    ''' <exception cref="ApplicationException">An exception was thrown querying the database.</exception>
    Friend Shared Sub Delete( _
        ByVal scConnection As SqlConnection, _
        ByVal strReceiptName As String, _
        ByVal strReceiptOptionName As String)

        Using toTrace As New TraceObject()

            Try

                Dim strQuery As String = "DELETE FROM [PosReceiptOptions] " & _
                    "WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"

                ' Unlike the adapter in the fill methods, ExecuteNonQuery does not open the
                ' connection, so scConnection must already be open. The caller owns it and it is
                ' not closed here. No transaction is set, so the delete fails on a connection that
                ' has a pending local transaction.
                Using scCmd As New SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                    scCmd.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
                    scCmd.ExecuteNonQuery()
                End Using 'scCmd

            Catch oEx As Threading.ThreadAbortException

                toTrace.Exception(oEx)
                Throw
                'Do not log this exception

            Catch oEx As Exception

                toTrace.Exception(oEx)

                Throw New ApplicationException("clsDbPosReceiptOptions.Delete: Error deleting data from table ""PosReceiptOptions"": " & oEx.Message, oEx)

            End Try

        End Using 'toTrace

    End Sub

#End Region 'Delete Methods

#End Region 'Friend Methods

End Class
