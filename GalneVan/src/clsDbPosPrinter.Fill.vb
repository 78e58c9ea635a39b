' Reads rows of the PosPrinter table into a caller-supplied DataSet through a family of shared
' overloads, and deletes rows by their Guid key. Every fill overload selects the same nine columns
' and may narrow them with a WHERE clause, built either from parameter names or from the key. It
' may then append a checked ORDER BY, and loads the result into the DataSet table named
' "PosPrinter" through a SqlDataAdapter. Overloads taking a SqlTransaction bind the command to it,
' while the others run on the bare connection. Each method runs inside a trace object and turns
' failures into an ApplicationException holding the original as InnerException, except thread
' aborts, which are rethrown as they are.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPrinter

#Region "Declarations"
#End Region 'Declarations

#Region "FillDataSets"
    ''' <summary>
    ''' Loads every row with no filter or order, so rows arrive in whatever order the server returns
    ''' them. SqlDataAdapter.Fill opens scConnection itself if it is closed and closes it again
    ''' afterwards; a connection that is already open is left open.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        ' The trace object lives for the whole call, and the Using disposes it on every exit path,
        ' including the rethrows below.
        Using p_objTraceObject As New modPerformance.TraceObject()
            Try
                Dim sSQL As String

                ' These nine columns are the ones every overload in this file selects; a new
                ' column must be added to each copy of this string before it appears in the
                ' DataSet.
                sSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"

                Using cmdCommand As New SqlCommand(sSQL, scConnection)
                    ' Timeout in seconds; a slower query raises a SqlException, which ends in the
                    ' wrapping catch below.
                    cmdCommand.CommandTimeout = 60
                    Using da As New SqlDataAdapter(cmdCommand)
                        ' Rows go into the table named "PosPrinter", which the adapter creates on
                        ' first use. Unless that table already has a primary key, calling again on
                        ' the same DataSet appends duplicate rows rather than refreshing them.
                        da.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' The abort is reported and rethrown as itself, so it is not turned into the
                ' ApplicationException built in the general catch below.
                p_objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                p_objTraceObject.Exception(ex)
                ' Any other failure, including ArgumentExceptions raised inside this Try, reaches
                ' callers as ApplicationException, so callers must read InnerException to learn
                ' the real cause.
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same unfiltered read as Fill, but sorted by a caller-supplied expression. Because that
    ''' expression is pasted into the SQL text, it has to pass the pattern check first.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        Using p_objTraceObject As New modPerformance.TraceObject()
            Try
                Dim sSQL As String

                ' The pattern admits only a comma-separated list of column names. Each name is
                ' either bare word characters or square brackets holding word characters and
                ' spaces, may be dotted into parts, and may be followed by ASC or DESC in any
                ' case. For example "[ReceiptName] desc, Active" passes, while an empty string,
                ' "Name;" or "Name -- x" fails. A null strOrderBy makes IsMatch throw
                ' ArgumentNullException. Either failure is caught below and rewrapped as
                ' ApplicationException.
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ArgumentException("Invalid sort expression.", "strOrderBy")
                sSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter] ORDER BY " & strOrderBy

                Using cmdCommand As New SqlCommand(sSQL, scConnection)
                    cmdCommand.CommandTimeout = 60
                    Using da As New SqlDataAdapter(cmdCommand)
                        da.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p_objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                p_objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using p_objTraceObject As New modPerformance.TraceObject()
            Try
                Dim sSQL As String
                Dim pParam As SqlParameter

                Dim strWhere As New List(Of String)
                sSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
                For Each pParam In aspParams
                    ' Checked before any SQL runs, because the same name is also the placeholder
                    ' in the generated text and would not bind without its '@'.
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    ' Trim strips '@' from both ends, so "@Device" yields "[Device] = @Device".
                    ' The name itself is concatenated into the SQL, so only names of known columns
                    ' belong here; the values travel as real parameters.
                    strWhere.Add("["c + pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                Next
                ' Two parameters "@Name" and "@Active" give " WHERE [Name] = @Name AND [Active] =
                ' @Active". With none passed, the clause is left off and every row is loaded.
                If strWhere.Count > 0 Then sSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")

                Using cmdCommand As New SqlCommand(sSQL, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached to this command.
                    ' SqlParameterCollection refuses a parameter that already sits in another
                    ' command's collection, so callers should pass fresh objects.
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmdCommand)
                        da.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p_objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                p_objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the equality filter of the ParamArray Fill with the sort check of FillSort. ORDER
    ''' BY must follow WHERE in the SQL text, which is why it is appended last.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using p_objTraceObject As New modPerformance.TraceObject()
            Try
                Dim sSQL As String
                Dim pParam As SqlParameter

                Dim strWhere As New List(Of String)
                sSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    strWhere.Add("["c + pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                Next
                If strWhere.Count > 0 Then sSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
                ' Checked after the WHERE text is built but before the command exists, so a bad
                ' sort fails before any query reaches the server.
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ArgumentException("Invalid sort expression.", "strOrderBy")
                sSQL &= " ORDER BY " & strOrderBy

                Using cmdCommand As New SqlCommand(sSQL, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmdCommand)
                        da.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p_objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                p_objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Works like the ParamArray Fill, but string-valued parameters are compared with LIKE. Their
    ''' values may therefore carry SQL wildcards such as '%' and '_', which the caller adds.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using p_objTraceObject As New modPerformance.TraceObject()
            Try
                Dim sSQL As String
                Dim pParam As SqlParameter

                Dim strWhere As New List(Of String)
                sSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    ' The comparison is chosen per parameter by the runtime type of Value. "@Name"
                    ' holding "Star%" becomes "[Name] LIKE @Name", while "@Active" holding True,
                    ' or any parameter whose Value is Nothing or DBNull, stays an equality test.
                    If TypeOf pParam.Value Is String Then
                        strWhere.Add("["c + pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
                    Else
                        strWhere.Add("["c + pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                    End If
                Next
                If strWhere.Count > 0 Then sSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")

                Using cmdCommand As New SqlCommand(sSQL, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmdCommand)
                        da.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p_objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                p_objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' FillLike with a sort. The LIKE-or-equality choice and the sort check work as in FillLike and
    ''' FillSort, and ORDER BY is placed after the WHERE clause.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using p_objTraceObject As New modPerformance.TraceObject()
            Try
                Dim sSQL As String
                Dim pParam As SqlParameter

                Dim strWhere As New List(Of String)
                sSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    If TypeOf pParam.Value Is String Then
                        strWhere.Add("["c + pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
                    Else
                        strWhere.Add("["c + pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                    End If
                Next
                If strWhere.Count > 0 Then sSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ArgumentException("Invalid sort expression.", "strOrderBy")
                sSQL &= " ORDER BY " & strOrderBy

                Using cmdCommand As New SqlCommand(sSQL, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmdCommand)
                        da.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p_objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                p_objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the rows whose PosPrinterID equals guidPosPrinterID; an unknown Guid adds no rows and
    ''' raises no error.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal guidPosPrinterID As Guid)
        Using p_objTraceObject As New modPerformance.TraceObject()
            Try
                Dim sSQL As String

                sSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
                sSQL &= " WHERE [PosPrinterID] = @PosPrinterID"

                Using cmdCommand As New SqlCommand(sSQL, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Guid, so the parameter is sent as
                    ' uniqueidentifier.
                    cmdCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)
                    Using da As New SqlDataAdapter(cmdCommand)
                        da.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p_objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                p_objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Key lookup with a sort. The expression is still checked before it is appended, even though
    ''' the WHERE clause already fixes a single key value.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidPosPrinterID As Guid)
        Using p_objTraceObject As New modPerformance.TraceObject()
            Try
                Dim sSQL As String

                sSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
                sSQL &= " WHERE [PosPrinterID] = @PosPrinterID"
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ArgumentException("Invalid sort expression.", "strOrderBy")
                sSQL &= " ORDER BY " & strOrderBy

                Using cmdCommand As New SqlCommand(sSQL, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)
                    Using da As New SqlDataAdapter(cmdCommand)
                        da.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p_objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                p_objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' From here on, the overloads mirror those above and differ only in passing stTransaction to
    ''' the command.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using p_objTraceObject As New modPerformance.TraceObject()
            Try
                Dim sSQL As String

                sSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"

                ' When scConnection has an open local transaction, SqlCommand refuses to run
                ' unless its Transaction is that one. So stTransaction must belong to
                ' scConnection, and the read then sees that transaction's uncommitted changes.
                Using cmdCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    Using da As New SqlDataAdapter(cmdCommand)
                        da.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p_objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                p_objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Sorted full read inside the caller's transaction. The sort is validated before the SQL
    ''' string is assembled, as in the FillSort without a transaction.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using p_objTraceObject As New modPerformance.TraceObject()
            Try
                Dim sSQL As String

                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ArgumentException("Invalid sort expression.", "strOrderBy")
                sSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter] ORDER BY " & strOrderBy

                Using cmdCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    Using da As New SqlDataAdapter(cmdCommand)
                        da.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p_objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                p_objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality-filtered read inside the caller's transaction, building the WHERE clause the same
    ''' way as the ParamArray Fill without a transaction.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using p_objTraceObject As New modPerformance.TraceObject()
            Try
                Dim sSQL As String
                Dim pParam As SqlParameter

                Dim strWhere As New List(Of String)
                sSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If

                    strWhere.Add("["c + pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                Next
                If strWhere.Count > 0 Then sSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")

                Using cmdCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    ' The parameters and the transaction both attach to this one command, so the
                    ' filter values are bound inside the transaction's scope.
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmdCommand)
                        da.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p_objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                p_objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality filter plus sort inside the caller's transaction; the WHERE clause is built first,
    ''' then the sort is checked and appended.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using p_objTraceObject As New modPerformance.TraceObject()
            Try
                Dim sSQL As String
                Dim pParam As SqlParameter

                Dim strWhere As New List(Of String)
                sSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    strWhere.Add("["c + pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                Next
                If strWhere.Count > 0 Then sSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ArgumentException("Invalid sort expression.", "strOrderBy")
                sSQL &= " ORDER BY " & strOrderBy

                Using cmdCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmdCommand)
                        da.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p_objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                p_objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Applies LIKE to string parameters and equality to the rest, inside the caller's transaction.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using p_objTraceObject As New modPerformance.TraceObject()
            Try
                Dim sSQL As String
                Dim pParam As SqlParameter

                Dim strWhere As New List(Of String)
                sSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    ' A string value selects LIKE and anything else selects '=', with the same
                    ' per-parameter rule as FillLike without a transaction.
                    If TypeOf pParam.Value Is String Then
                        strWhere.Add("["c + pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
                    Else
                        strWhere.Add("["c + pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                    End If
                Next
                If strWhere.Count > 0 Then sSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")

                Using cmdCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmdCommand)
                        da.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p_objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                p_objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' LIKE filter and checked sort together, inside the caller's transaction.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using p_objTraceObject As New modPerformance.TraceObject()
            Try
                Dim sSQL As String
                Dim pParam As SqlParameter

                Dim strWhere As New List(Of String)
                sSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    If TypeOf pParam.Value Is String Then
                        strWhere.Add("["c + pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
                    Else
                        strWhere.Add("["c + pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                    End If
                Next
                If strWhere.Count > 0 Then sSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ArgumentException("Invalid sort expression.", "strOrderBy")
                sSQL &= " ORDER BY " & strOrderBy

                Using cmdCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmdCommand)
                        da.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p_objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                p_objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Key lookup inside the caller's transaction, so a row inserted earlier in that transaction is
    ''' visible before it commits.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosPrinterID As Guid)
        Using p_objTraceObject As New modPerformance.TraceObject()
            Try
                Dim sSQL As String

                sSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
                sSQL &= " WHERE [PosPrinterID] = @PosPrinterID"

                Using cmdCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)
                    Using da As New SqlDataAdapter(cmdCommand)
                        da.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p_objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                p_objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " + ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region 'FillDataSets

#Region "Delete"
    ''' <summary>
    ''' Deletes the rows whose PosPrinterID equals the given Guid on a new connection built from
    ''' g_strConnectionString. It therefore takes no part in any SqlTransaction a caller holds on
    ''' another connection.
    ''' </summary>
    Friend Shared Sub Delete(ByVal guidPosPrinterID As Guid)
        Using p_objTraceObject As New modPerformance.TraceObject()
            Try
                Dim sSQL As String

                sSQL = "DELETE FROM [PosPrinter]"
                sSQL &= " WHERE [PosPrinterID] = @PosPrinterID"

                ' This method owns the connection; the Using disposes it even when the command
                ' throws.
                Using scConn As New SqlConnection(g_strConnectionString)
                    scConn.Open()
                    Using scCommand As New SqlCommand(sSQL, scConn)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)
                        ' The affected-row count is discarded, so deleting a Guid that no longer
                        ' exists completes without error.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Reached only on success; if ExecuteNonQuery throws, disposal by the Using
                    ' still closes the connection.
                    scConn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                p_objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                p_objTraceObject.Exception(ex)
                ' Wrapped in the same way as the fill errors, with a Delete prefix in the message
                ' and the original kept as InnerException.
                Throw New ApplicationException("clsDbPosPrinter.Delete: Error deleting data from table ""PosPrinter"": " + ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region 'Delete

End Class
