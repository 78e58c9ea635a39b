' Loads rows of the OperatorAccess table (operator code, access ID, granted flag) into a DataTable
' named "OperatorAccess" inside a DataSet the caller passes in. Each overload builds a SELECT
' text, runs it through a SqlCommand and a SqlDataAdapter, and then disposes both. The overloads
' differ in three ways. They either open their own connection from g_strConnectionString or use
' one the caller supplies. Their WHERE clause is absent, built from caller parameters (with = or
' LIKE), or fixed to the operator code and access ID pair. They may also append an ORDER BY. Every
' overload records exceptions on a TraceObject and rethrows any error other than a thread abort as
' an ApplicationException wrapping the original.
Option Strict On
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOperatorAccess

    ''' <summary>
    ''' Reads every row with no filter and no ordering, on a connection this method opens and
    ''' disposes itself. SqlDataAdapter.Fill adds rows to an existing "OperatorAccess" table and
    ''' does not clear it. Repeated calls on the same DataSet therefore accumulate rows, unless the
    ''' table has a primary key, in which case matching rows are refreshed instead.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet)

        ' The Try sits inside this Using, so both Catch blocks can still call trace.Exception
        ' before the trace object is disposed.
        Using trace As New TraceObject
            Try
                Dim strSql As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                ' The Using closes and disposes the connection even when Open or Fill throws. The
                ' explicit Close further down only runs on success.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Opening the connection before Fill means the adapter finds it already open,
                    ' uses it as is and does not close it. Closing is left to this method.
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, scConnection)
                        ' Raises the limit from the SqlCommand default of 30 seconds to 60. A
                        ' slower query fails with a timeout SqlException, which is wrapped below.
                        cmdCommand.CommandTimeout = 60
                        Using odaAdaptor As New System.Data.SqlClient.SqlDataAdapter(cmdCommand)
                            ' The second argument names the DataTable. The table is created on
                            ' first use, with columns inferred from the three selected fields.
                            odaAdaptor.Fill(dsDataSet, "OperatorAccess")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex) : Throw
            Catch ex As Exception
                ' Every other failure is logged and rethrown as an ApplicationException. Its
                ' message includes the table name and the original message, and the original
                ' exception is kept as the inner exception for callers that need the SqlException
                ' details.
                trace.Exception(ex) : Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' strOrderBy is placed after ORDER BY exactly as given. It must therefore be a valid ordering
    ''' list, such as "[fldOperatorCode], [fldAccessID] DESC".
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String)

        Using trace As New TraceObject
            Try
                ' An empty or Nothing strOrderBy becomes ORDER BY (SELECT NULL), which is valid
                ' syntax but asks for no particular order. For example, "" gives "... FROM
                ' [OperatorAccess] ORDER BY (SELECT NULL)".
                Dim strSql As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, scConnection)
                        cmdCommand.CommandTimeout = 60
                        Using odaAdaptor As New System.Data.SqlClient.SqlDataAdapter(cmdCommand)
                            odaAdaptor.Fill(dsDataSet, "OperatorAccess")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex) : Throw
            Catch ex As Exception
                trace.Exception(ex) : Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Filters by equality on any set of columns. Each parameter's name, without the @, is used as
    ''' the column name. With no parameters, every row is returned.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, ParamArray aspParams() As SqlParameter)

        Using trace As New TraceObject
            Try
                Dim spParam As SqlParameter

                ' Holds one condition per parameter, in the order the parameters were passed.
                ' These are joined into the WHERE clause after the loop.
                Dim lstParams As New List(Of String)

                Dim strSql As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                For Each spParam In aspParams
                    ' The name serves both as placeholder and, once stripped, as column name, so a
                    ' name without @ is refused before any SQL is built. The ApplicationException
                    ' thrown here is caught by the general Catch below and wrapped again.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim removes @ from both ends of the name. For example, "@fldAccessID"
                    ' produces "[fldAccessID] = @fldAccessID". A DBNull value compared with =
                    ' never matches, so NULL columns cannot be selected this way.
                    lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' With two parameters the text becomes "... WHERE [fldOperatorCode] =
                ' @fldOperatorCode AND [fldAccessID] = @fldAccessID". With none, the WHERE is left
                ' out entirely.
                If lstParams.Count > 0 Then strSql &= " WHERE " & Join(lstParams.ToArray, " AND ")
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, scConnection)
                        cmdCommand.CommandTimeout = 60
                        ' The caller's own SqlParameter objects are added, not copies.
                        ' SqlParameterCollection rejects a parameter that another collection
                        ' already holds, so the same instances are not meant for a second command.
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using odaAdaptor As New System.Data.SqlClient.SqlDataAdapter(cmdCommand)
                            odaAdaptor.Fill(dsDataSet, "OperatorAccess")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex) : Throw
            Catch ex As Exception
                trace.Exception(ex) : Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Combines the parameter-built equality filter with an ORDER BY. The ordering text follows the
    ''' same empty-string rule as the FillSort without parameters.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams() As SqlParameter)

        Using trace As New TraceObject
            Try
                Dim spParam As SqlParameter

                Dim lstParams As New List(Of String)

                Dim strSql As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' The WHERE must be appended before the ORDER BY below, because SQL requires that
                ' clause order.
                If lstParams.Count > 0 Then strSql &= " WHERE " & Join(lstParams.ToArray, " AND ")
                ' For example, parameter "@fldOperatorCode" with strOrderBy "[fldAccessID]" gives
                ' "... WHERE [fldOperatorCode] = @fldOperatorCode ORDER BY [fldAccessID]".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, scConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using odaAdaptor As New System.Data.SqlClient.SqlDataAdapter(cmdCommand)
                            odaAdaptor.Fill(dsDataSet, "OperatorAccess")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex) : Throw
            Catch ex As Exception
                trace.Exception(ex) : Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Like the parameter-based Fill, except that parameters whose Value is a String are matched
    ''' with LIKE. Any wildcards therefore come from the value itself, such as "AB%".
    ''' </summary>
    Friend Shared Sub FillLike(dsDataSet As DataSet, ParamArray aspParams() As SqlParameter)

        Using trace As New TraceObject
            Try
                Dim spParam As SqlParameter

                Dim lstParams As New List(Of String)

                Dim strSql As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The test looks at the runtime type of Value, not at SqlDbType. A Short value
                    ' 5 on "@fldOperatorCode" gives "[fldOperatorCode] = @fldOperatorCode". A
                    ' Nothing or DBNull value is not a String, so it also gets =.
                    If TypeOf (spParam.Value) Is String Then
                        ' A string value with no % or _ makes LIKE behave like equality. For
                        ' example, value "12" on "@fldAccessID" matches only rows whose access ID
                        ' converts to "12".
                        lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' All conditions, LIKE and = alike, are joined with AND, so a row must satisfy
                ' every one.
                If lstParams.Count > 0 Then strSql &= " WHERE " & Join(lstParams.ToArray, " AND ")
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, scConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using odaAdaptor As New System.Data.SqlClient.SqlDataAdapter(cmdCommand)
                            odaAdaptor.Fill(dsDataSet, "OperatorAccess")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex) : Throw
            Catch ex As Exception
                trace.Exception(ex) : Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Same LIKE-or-equality filter as FillLike, followed by an ORDER BY built from strOrderBy. An
    ''' empty strOrderBy gives ORDER BY (SELECT NULL).
    ''' </summary>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams() As SqlParameter)

        Using trace As New TraceObject
            Try
                Dim spParam As SqlParameter

                Dim lstParams As New List(Of String)

                Dim strSql As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf (spParam.Value) Is String Then
                        lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then strSql &= " WHERE " & Join(lstParams.ToArray, " AND ")
                ' Appended after the WHERE clause, which has already been added to strSql above.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, scConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using odaAdaptor As New System.Data.SqlClient.SqlDataAdapter(cmdCommand)
                            odaAdaptor.Fill(dsDataSet, "OperatorAccess")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex) : Throw
            Catch ex As Exception
                trace.Exception(ex) : Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Selects the rows whose operator code and access ID both equal the given values, using a
    ''' fixed WHERE clause instead of caller-built parameters.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, shtfldOperatorCode As Short, lngfldAccessID As Long)

        Using trace As New TraceObject
            Try
                Dim strSql As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]" & _
                    " WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, scConnection)
                        cmdCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the .NET type: Short becomes
                        ' SmallInt and Long becomes BigInt. The parameter names must match the
                        ' placeholders in the WHERE text exactly.
                        cmdCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        cmdCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                        Using odaAdaptor As New System.Data.SqlClient.SqlDataAdapter(cmdCommand)
                            odaAdaptor.Fill(dsDataSet, "OperatorAccess")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex) : Throw
            Catch ex As Exception
                trace.Exception(ex) : Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Fixed operator code and access ID filter with a caller-supplied ORDER BY list. An empty
    ''' strOrderBy falls back to ORDER BY (SELECT NULL).
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, shtfldOperatorCode As Short, lngfldAccessID As Long)

        Using trace As New TraceObject
            Try
                Dim strSql As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]" & _
                    " WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID" & _
                    " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, scConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        cmdCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                        Using odaAdaptor As New System.Data.SqlClient.SqlDataAdapter(cmdCommand)
                            odaAdaptor.Fill(dsDataSet, "OperatorAccess")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex) : Throw
            Catch ex As Exception
                trace.Exception(ex) : Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Reads every row over a connection the caller owns. It is never opened, closed or disposed
    ''' here. If it arrives closed, SqlDataAdapter.Fill opens it and closes it again afterwards. If
    ''' it arrives open, it stays open.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection)

        Using trace As New TraceObject
            Try
                Dim strSql As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                ' Only the command and adapter are in Using blocks, so disposing them leaves the
                ' caller's connection alone. The command gets no SqlTransaction, so it cannot run
                ' on a connection that has a pending local transaction.
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    Using odaAdaptor As New System.Data.SqlClient.SqlDataAdapter(cmdCommand)
                        odaAdaptor.Fill(dsDataSet, "OperatorAccess")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex) : Throw
            Catch ex As Exception
                trace.Exception(ex) : Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Caller-owned connection with an ORDER BY from strOrderBy, or (SELECT NULL) when it is empty.
    ''' No WHERE clause is added.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection)

        Using trace As New TraceObject
            Try
                Dim strSql As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    Using odaAdaptor As New System.Data.SqlClient.SqlDataAdapter(cmdCommand)
                        odaAdaptor.Fill(dsDataSet, "OperatorAccess")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex) : Throw
            Catch ex As Exception
                trace.Exception(ex) : Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Parameter-built equality filter on a caller-owned connection. It follows the same @ rule and
    ''' the same AND joining as the Fill that opens its own connection.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

        Using trace As New TraceObject
            Try
                Dim spParam As SqlParameter

                Dim lstParams As New List(Of String)

                Dim strSql As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters the WHERE is left out and the whole table is read over the
                ' caller's connection.
                If lstParams.Count > 0 Then strSql &= " WHERE " & Join(lstParams.ToArray, " AND ")
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' The caller's parameter instances join this command's collection, the same as
                    ' in the overloads that open their own connection.
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using odaAdaptor As New System.Data.SqlClient.SqlDataAdapter(cmdCommand)
                        odaAdaptor.Fill(dsDataSet, "OperatorAccess")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex) : Throw
            Catch ex As Exception
                trace.Exception(ex) : Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Parameter-built equality filter plus ORDER BY, on a caller-owned connection. The WHERE text
    ''' is completed before the ORDER BY is appended.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

        Using trace As New TraceObject
            Try
                Dim spParam As SqlParameter

                Dim lstParams As New List(Of String)

                Dim strSql As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If lstParams.Count > 0 Then strSql &= " WHERE " & Join(lstParams.ToArray, " AND ")
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using odaAdaptor As New System.Data.SqlClient.SqlDataAdapter(cmdCommand)
                        odaAdaptor.Fill(dsDataSet, "OperatorAccess")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex) : Throw
            Catch ex As Exception
                trace.Exception(ex) : Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' LIKE for string-valued parameters and = for all others, on a caller-owned connection that is
    ''' left in whatever state Fill leaves it.
    ''' </summary>
    Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

        Using trace As New TraceObject
            Try
                Dim spParam As SqlParameter

                Dim lstParams As New List(Of String)

                Dim strSql As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' As in FillLike, the choice depends only on whether Value is a String at run
                    ' time.
                    If TypeOf (spParam.Value) Is String Then
                        lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then strSql &= " WHERE " & Join(lstParams.ToArray, " AND ")
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using odaAdaptor As New System.Data.SqlClient.SqlDataAdapter(cmdCommand)
                        odaAdaptor.Fill(dsDataSet, "OperatorAccess")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex) : Throw
            Catch ex As Exception
                trace.Exception(ex) : Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' LIKE-or-equality filter with an ORDER BY on a caller-owned connection. An empty strOrderBy
    ''' yields ORDER BY (SELECT NULL).
    ''' </summary>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

        Using trace As New TraceObject
            Try
                Dim spParam As SqlParameter

                Dim lstParams As New List(Of String)

                Dim strSql As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf (spParam.Value) Is String Then
                        lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then strSql &= " WHERE " & Join(lstParams.ToArray, " AND ")
                ' Must follow the WHERE appended on the line above. For example,
                ' "[fldOperatorCode] DESC" gives "... WHERE ... ORDER BY [fldOperatorCode] DESC".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using odaAdaptor As New System.Data.SqlClient.SqlDataAdapter(cmdCommand)
                        odaAdaptor.Fill(dsDataSet, "OperatorAccess")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex) : Throw
            Catch ex As Exception
                trace.Exception(ex) : Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Fixed operator code and access ID filter on a caller-owned connection. The two values are
    ''' passed as SmallInt and BigInt parameters through AddWithValue.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, shtfldOperatorCode As Short, lngfldAccessID As Long)

        Using trace As New TraceObject
            Try
                Dim strSql As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]" & _
                    " WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' The names here must match @fldOperatorCode and @fldAccessID in the SQL text,
                    ' or the server reports an undeclared variable.
                    cmdCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    cmdCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using odaAdaptor As New System.Data.SqlClient.SqlDataAdapter(cmdCommand)
                        odaAdaptor.Fill(dsDataSet, "OperatorAccess")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex) : Throw
            Catch ex As Exception
                trace.Exception(ex) : Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using

    End Sub


End Class
