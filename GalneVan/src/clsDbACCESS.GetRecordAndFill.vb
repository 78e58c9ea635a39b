' Reads rows of the ACCESS table (fldAccessID, fldAccessDescription, fldAccessActive) into
' DataSets through shared SqlClient helpers. GetRecord and GetRecordLike return a new clsDsACCESS
' using a connection and transaction the caller supplies. The Fill family loads rows into a
' DataSet the caller passes, on either a connection opened from g_strConnectionString or one the
' caller supplies. Filters come from a single fldAccessID or from SqlParameters whose names, minus
' the '@', serve as column names and are joined with AND; the Like variants compare string values
' with LIKE, and the sort variants append an ORDER BY that CheckedAccessOrderBy vets first. Each
' query method logs failures through a TraceObject and rethrows them wrapped in an
' ApplicationException, except ThreadAbortException, which passes through as it is.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbACCESS

    ''' <summary>
    ''' Checks that a sort expression only names columns of the ACCESS table, each optionally followed by ASC or DESC.
    ''' </summary>
    ''' <param name="strOrderBy">Sort expression</param>
    ''' <returns>The sort expression unchanged</returns>
    Private Shared Function CheckedAccessOrderBy(ByVal strOrderBy As String) As String
        ' Only these three names can pass, and the comparison below ignores case, so 'fldaccessid'
        ' is accepted as well.
        Dim astrColumns() As String = {"fldAccessID", "fldAccessDescription", "fldAccessActive"}
        ' Split breaks the expression at commas and checks each term on its own. For example,
        ' 'fldAccessDescription DESC, [fldAccessID]' gives two terms. An empty expression still
        ' yields one empty term, and a trailing comma adds one, so both fail the test below.
        For Each strTerm As String In Split(strOrderBy, ",")
            ' Empty entries are dropped, so runs of spaces collapse: 'fldAccessID   desc' becomes
            ' the two parts 'fldAccessID' and 'desc'.
            Dim astrParts() As String = Trim(strTerm).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            ' A term passes only as one known column name, with surrounding square brackets
            ' ignored, optionally followed by ASC or DESC in any letter case. 'fldAccessActive
            ' DESC NULLS' fails because it has three parts, and 'fldAccessID, x' fails on the
            ' unknown name x.
            If astrParts.Length = 0 OrElse astrParts.Length > 2 _
               OrElse Not astrColumns.Contains(astrParts(0).Trim("["c, "]"c), StringComparer.OrdinalIgnoreCase) _
               OrElse (astrParts.Length = 2 AndAlso Not {"ASC", "DESC"}.Contains(astrParts(1).ToUpperInvariant())) Then
                ' The whole expression is rejected, not just the bad term. Every caller in this
                ' class runs the check before it builds its command, so nothing reaches the
                ' server, and the caller's general handler wraps this exception again.
                Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
        Next
        ' The input is returned verbatim, with its original spacing and case, so it can be
        ' concatenated directly after ORDER BY.
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Get record based on fldAccessID
    ''' </summary>
    ''' <param name="scConnection">Open connection to the database</param>
    ''' <param name="stTransaction">Transaction to execute command under</param>
    ''' <param name="lngfldAccessID">fldAccessID</param>
    ''' <returns>clsDsACCESS containing matching records</returns>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldAccessID As Long) As clsDsACCESS
        ' Disposing the trace object at End Using covers every exit, including the return and both
        ' rethrow paths.
        Using LocalTrace As New TraceObject

            Try

                'Build Sql command
                Const cstrSql As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] WHERE [fldAccessID] = @fldAccessID"
                ' The command is given the caller's transaction because SqlClient refuses to run a
                ' command on a connection with a pending local transaction unless the command is
                ' enlisted in it; Nothing is accepted when no transaction is open.
                Using scmdToExecute As New SqlCommand(cstrSql, scConnection, stTransaction)
                    ' The timeout is five seconds. A query that runs longer raises a SqlException,
                    ' which the general handler below wraps.
                    scmdToExecute.CommandTimeout = 5

                    'Add parameters
                    scmdToExecute.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                    'Execute Sql command
                    Using sdaMyDataAdapter As New SqlDataAdapter(scmdToExecute)

                        'Fill dataset
                        Dim dtACCESS As New clsDsACCESS
                        ' The adapter opens a closed connection for the duration of the fill and
                        ' closes it again; an open connection stays open. Rows go into a table
                        ' named ACCESS inside the new dataset, and when nothing matches, the table
                        ' is empty rather than the result being Nothing.
                        sdaMyDataAdapter.Fill(dtACCESS, "ACCESS")

                        ' Returning from inside the Using blocks still disposes the adapter and
                        ' the command before the caller receives the dataset.
                        Return dtACCESS

                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                'Catch ThreadAbortException and allow calling procedure to deal with it.
                LocalTrace.Exception(exThreadAbort)
                ' The exception is rethrown without wrapping. This clause must stay ahead of the
                ' general Exception clause, which would otherwise catch it and turn it into an
                ' ApplicationException.
                Throw

            Catch ex As Exception

                'Log error
                LocalTrace.Exception(ex)

                ' The original exception is kept as InnerException, and its message is appended so
                ' the wrapper can be read on its own in a log.
                Throw New System.ApplicationException("clsDbACCESS.GetRecord: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using
    End Function


    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsACCESS
        Using LocalTrace As New TraceObject

            Try

                'Build parameter list, command string & add parameters.
                Dim aparamsToAdd As New List(Of String)
                Dim strSql As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                ' Each parameter becomes one equality term. For example, @fldAccessActive and
                ' @fldAccessID give '[fldAccessActive] = @fldAccessActive AND [fldAccessID] =
                ' @fldAccessID' once joined below.
                For Each sprmThisParam As SqlParameter In aspParams
                    ' Without the '@', the name could not serve as a placeholder in the SQL text,
                    ' so the call fails here before any SQL is sent.
                    If Not sprmThisParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmThisParam.ParameterName)
                    ' Trim removes '@' from both ends of the name, and the remainder is wrapped in
                    ' square brackets to form the column reference.
                    aparamsToAdd.Add("[" & sprmThisParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & sprmThisParam.ParameterName)
                Next
                'Add the where clause and combine all the statements in the strSQL string.
                If aparamsToAdd.Count > 0 Then strSql &= " WHERE " & Join(aparamsToAdd.ToArray, " AND ")

                Using scmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    scmdToExecute.CommandTimeout = 5

                    ' The parameters are attached after the text is built. Only their names appear
                    ' in the SQL string; the values travel separately as parameter values.
                    scmdToExecute.Parameters.AddRange(aspParams)

                    Using sdaMyDataAdapter As New SqlDataAdapter(scmdToExecute)

                        'Fill dataset
                        Dim dtACCESS As New clsDsACCESS
                        ' A parameter name that matches no column makes SQL Server reject the
                        ' query, and that error surfaces as the wrapped ApplicationException
                        ' below.
                        sdaMyDataAdapter.Fill(dtACCESS, "ACCESS")

                        Return dtACCESS
                    End Using

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                'Catch ThreadAbortException and allow calling procedure to deal with it.
                LocalTrace.Exception(exThreadAbort)
                ' A thread abort reaches the caller unchanged, after it has been recorded on the
                ' trace object.
                Throw

            Catch ex As Exception

                'Log error
                LocalTrace.Exception(ex)

                ' Every other failure, including the missing-'@' check above, arrives here and is
                ' wrapped with the table name.
                Throw New System.ApplicationException("clsDbACCESS.GetRecord: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using
    End Function


    ''' <summary>
    ''' Works like the parameter-based GetRecord, except that string values are matched with LIKE,
    ''' so wildcards such as '%' in a value take effect. Other values, including DBNull, use
    ''' equality.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsACCESS
        Using LocalTrace As New TraceObject

            Try

                'Build parameter list, command string & add parameters.
                Dim aparamsToAdd As New List(Of String)
                Dim strSql As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each sprmThisParam As SqlParameter In aspParams
                    If Not sprmThisParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmThisParam.ParameterName)

                    ' The choice depends on the runtime type of Value. 'Adm%' for
                    ' @fldAccessDescription gives '[fldAccessDescription] LIKE
                    ' @fldAccessDescription', while True for @fldAccessActive gives
                    ' '[fldAccessActive] = @fldAccessActive'. A Value of Nothing is not a String,
                    ' so it falls through to equality.
                    If TypeOf sprmThisParam.Value Is String Then
                        aparamsToAdd.Add("[" & sprmThisParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & sprmThisParam.ParameterName)
                    Else
                        aparamsToAdd.Add("[" & sprmThisParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & sprmThisParam.ParameterName)
                    End If
                Next
                'Add the where clause and combine all the statements in the strSQL string.
                If aparamsToAdd.Count > 0 Then strSql &= " WHERE " & Join(aparamsToAdd.ToArray, " AND ")

                Using scmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    scmdToExecute.CommandTimeout = 5

                    ' The placeholders in the text match these parameters by name, so the values
                    ' must be attached to this command before the fill.
                    scmdToExecute.Parameters.AddRange(aspParams)

                    Using sdaMyDataAdapter As New SqlDataAdapter(scmdToExecute)

                        'Fill dataset
                        Dim dtACCESS As New clsDsACCESS
                        ' All terms are combined with AND, so each extra parameter can only narrow
                        ' the result.
                        sdaMyDataAdapter.Fill(dtACCESS, "ACCESS")

                        Return dtACCESS
                    End Using

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                'Catch ThreadAbortException and allow calling procedure to deal with it.
                LocalTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                'Log error
                LocalTrace.Exception(ex)

                Throw New System.ApplicationException("clsDbACCESS.GetRecord: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using
    End Function

    ''' <summary>
    ''' Fills the dataset with records returned from the database.
    ''' </summary>
    ''' <param name="dsDataSet">Dataset to fill</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        Using LocalTrace As New TraceObject

            Try

                ' There is no WHERE clause, so every row of ACCESS is loaded.
                Dim strSql As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"

                ' The method opens its own connection from the shared connection string and
                ' disposes it at End Using, so the caller holds no connection at any point.
                Using scnMyConnection As New SqlConnection(g_strConnectionString)
                    scnMyConnection.Open()

                    Using scmdToExecute As New SqlCommand(strSql, scnMyConnection)
                        scmdToExecute.CommandTimeout = 5

                        Using sdaMyDataAdapter As New SqlDataAdapter(scmdToExecute)
                            ' Rows are added to the caller's dataset under the ACCESS table, which
                            ' is created if it is missing. An existing table keeps its rows, so
                            ' repeated calls append rows unless a primary key lets the adapter
                            ' update matching rows instead.
                            sdaMyDataAdapter.Fill(dsDataSet, "ACCESS")
                        End Using

                    End Using

                    ' Disposal at End Using would also close the connection; this explicit Close
                    ' runs only on the success path.
                    scnMyConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                'Catch ThreadAbortException and allow calling procedure to deal with it.
                LocalTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                'Log error
                LocalTrace.Exception(ex)

                ' An open or query failure is wrapped here, and the connection is still disposed
                ' on the way out.
                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Loads every row, ordered by strOrderBy. For example, 'fldAccessDescription, fldAccessID
    ''' DESC' passes the check, while an empty string or an unknown column raises an exception
    ''' before the connection is opened.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        Using LocalTrace As New TraceObject

            Try

                Dim strSql As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] ORDER BY " & CheckedAccessOrderBy(strOrderBy)

                Using scnMyConnection As New SqlConnection(g_strConnectionString)
                    scnMyConnection.Open()

                    Using scmdToExecute As New SqlCommand(strSql, scnMyConnection)
                        scmdToExecute.CommandTimeout = 5

                        Using sdaMyDataAdapter As New SqlDataAdapter(scmdToExecute)
                            ' The ORDER BY sets the order in which new rows are appended to the
                            ' ACCESS table in the dataset.
                            sdaMyDataAdapter.Fill(dsDataSet, "ACCESS")
                        End Using

                    End Using

                    scnMyConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                'Catch ThreadAbortException and allow calling procedure to deal with it.
                LocalTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                'Log error
                LocalTrace.Exception(ex)

                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Fills on a private connection using a parameter filter whose WHERE text is built the same
    ''' way as in the parameter-based GetRecord; an empty parameter list loads the whole table.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using LocalTrace As New TraceObject

            Try

                'Build parameter list, command string & add parameters.
                Dim aparamsToAdd As New List(Of String)
                Dim strSql As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each sprmThisParam As SqlParameter In aspParams
                    ' The name check runs before the connection is opened, so a bad name costs no
                    ' round trip.
                    If Not sprmThisParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmThisParam.ParameterName)
                    aparamsToAdd.Add("[" & sprmThisParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & sprmThisParam.ParameterName)
                Next
                'Add the where clause and combine all the statements in the strSQL string.
                If aparamsToAdd.Count > 0 Then strSql &= " WHERE " & Join(aparamsToAdd.ToArray, " AND ")


                Using scnMyConnection As New SqlConnection(g_strConnectionString)
                    scnMyConnection.Open()

                    Using scmdToExecute As New SqlCommand(strSql, scnMyConnection)
                        scmdToExecute.CommandTimeout = 5

                        ' The text refers to these parameters only by name, so they have to be on
                        ' the command before the adapter executes it.
                        scmdToExecute.Parameters.AddRange(aspParams)

                        Using sdaMyDataAdapter As New SqlDataAdapter(scmdToExecute)
                            sdaMyDataAdapter.Fill(dsDataSet, "ACCESS")
                        End Using

                    End Using

                    scnMyConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                'Catch ThreadAbortException and allow calling procedure to deal with it.
                LocalTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                'Log error
                LocalTrace.Exception(ex)

                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Combines the equality filter with a vetted sort. WHERE has to precede ORDER BY in SQL, which
    ''' is why the sort is appended only after the optional WHERE clause.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using LocalTrace As New TraceObject

            Try

                'Build parameter list, command string & add parameters.
                Dim aparamsToAdd As New List(Of String)
                Dim strSql As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each sprmThisParam As SqlParameter In aspParams
                    If Not sprmThisParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmThisParam.ParameterName)
                    aparamsToAdd.Add("[" & sprmThisParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & sprmThisParam.ParameterName)
                Next
                'Add the where clause and combine all the statements in the strSQL string.
                If aparamsToAdd.Count > 0 Then strSql &= " WHERE " & Join(aparamsToAdd.ToArray, " AND ")
                ' For example, @fldAccessActive with the sort 'fldAccessID' yields '... FROM
                ' [ACCESS] WHERE [fldAccessActive] = @fldAccessActive ORDER BY fldAccessID'.
                ' Without parameters, the ORDER BY follows FROM directly.
                strSql &= " ORDER BY " & CheckedAccessOrderBy(strOrderBy)

                Using scnMyConnection As New SqlConnection(g_strConnectionString)
                    scnMyConnection.Open()

                    Using scmdToExecute As New SqlCommand(strSql, scnMyConnection)
                        scmdToExecute.CommandTimeout = 5

                        ' The same parameter objects whose names were written into the WHERE text
                        ' are attached here.
                        scmdToExecute.Parameters.AddRange(aspParams)

                        Using sdaMyDataAdapter As New SqlDataAdapter(scmdToExecute)
                            sdaMyDataAdapter.Fill(dsDataSet, "ACCESS")
                        End Using

                    End Using

                    scnMyConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                'Catch ThreadAbortException and allow calling procedure to deal with it.
                LocalTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                'Log error
                LocalTrace.Exception(ex)

                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Fills on a private connection with LIKE for string values and equality for all other values;
    ''' the result is unsorted.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using LocalTrace As New TraceObject

            Try

                'Build parameter list, command string & add parameters.
                Dim aparamsToAdd As New List(Of String)
                Dim strSql As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each sprmThisParam As SqlParameter In aspParams
                    If Not sprmThisParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmThisParam.ParameterName)

                    ' For example, '%admin%' as a string Value matches any description containing
                    ' that text, whereas an Integer or Boolean Value must match exactly.
                    If TypeOf sprmThisParam.Value Is String Then
                        aparamsToAdd.Add("[" & sprmThisParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & sprmThisParam.ParameterName)
                    Else
                        aparamsToAdd.Add("[" & sprmThisParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & sprmThisParam.ParameterName)
                    End If
                Next
                'Add the where clause and combine all the statements in the strSQL string.
                If aparamsToAdd.Count > 0 Then strSql &= " WHERE " & Join(aparamsToAdd.ToArray, " AND ")

                Using scnMyConnection As New SqlConnection(g_strConnectionString)
                    scnMyConnection.Open()

                    Using scmdToExecute As New SqlCommand(strSql, scnMyConnection)
                        scmdToExecute.CommandTimeout = 5

                        ' The LIKE pattern is passed as a parameter value, so wildcards come only
                        ' from what the caller puts in the string.
                        scmdToExecute.Parameters.AddRange(aspParams)

                        Using sdaMyDataAdapter As New SqlDataAdapter(scmdToExecute)
                            sdaMyDataAdapter.Fill(dsDataSet, "ACCESS")
                        End Using

                    End Using

                    scnMyConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                'Catch ThreadAbortException and allow calling procedure to deal with it.
                LocalTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                'Log error
                LocalTrace.Exception(ex)

                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Combines the LIKE or equality filter with an ORDER BY that has been checked against the
    ''' three column names.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using LocalTrace As New TraceObject

            Try

                'Build parameter list, command string & add parameters.
                Dim aparamsToAdd As New List(Of String)
                Dim strSql As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each sprmThisParam As SqlParameter In aspParams
                    If Not sprmThisParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmThisParam.ParameterName)

                    If TypeOf sprmThisParam.Value Is String Then
                        aparamsToAdd.Add("[" & sprmThisParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & sprmThisParam.ParameterName)
                    Else
                        aparamsToAdd.Add("[" & sprmThisParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & sprmThisParam.ParameterName)
                    End If
                Next
                'Add the where clause and combine all the statements in the strSQL string.
                If aparamsToAdd.Count > 0 Then strSql &= " WHERE " & Join(aparamsToAdd.ToArray, " AND ")
                ' Validation happens after the WHERE terms are built but before connecting, so an
                ' invalid sort never opens a connection.
                strSql &= " ORDER BY " & CheckedAccessOrderBy(strOrderBy)

                Using scnMyConnection As New SqlConnection(g_strConnectionString)
                    scnMyConnection.Open()

                    Using scmdToExecute As New SqlCommand(strSql, scnMyConnection)
                        scmdToExecute.CommandTimeout = 5

                        scmdToExecute.Parameters.AddRange(aspParams)

                        Using sdaMyDataAdapter As New SqlDataAdapter(scmdToExecute)
                            ' Rows arrive in the requested order and are appended to the ACCESS
                            ' table of the caller's dataset.
                            sdaMyDataAdapter.Fill(dsDataSet, "ACCESS")
                        End Using

                    End Using

                    scnMyConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                'Catch ThreadAbortException and allow calling procedure to deal with it.
                LocalTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                'Log error
                LocalTrace.Exception(ex)

                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Loads the rows whose fldAccessID equals the given value, using a private connection.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal lngfldAccessID As Long)
        Using LocalTrace As New TraceObject

            Try

                Dim strSql As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] WHERE [fldAccessID] = @fldAccessID"

                Using scnMyConnection As New SqlConnection(g_strConnectionString)
                    scnMyConnection.Open()

                    Using scmdToExecute As New SqlCommand(strSql, scnMyConnection)
                        scmdToExecute.CommandTimeout = 5

                        ' AddWithValue infers the SQL type from the Long, which gives a bigint
                        ' parameter.
                        scmdToExecute.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                        Using sdaMyDataAdapter As New SqlDataAdapter(scmdToExecute)
                            sdaMyDataAdapter.Fill(dsDataSet, "ACCESS")
                        End Using

                    End Using

                    scnMyConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                'Catch ThreadAbortException and allow calling procedure to deal with it.
                LocalTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                'Log error
                LocalTrace.Exception(ex)

                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Filters on one fldAccessID and sorts by the checked expression. The sort affects the result
    ''' only when more than one row carries that id.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal lngfldAccessID As Long)
        Using LocalTrace As New TraceObject

            Try

                ' The fixed WHERE comes first and the vetted ORDER BY is appended after it,
                ' keeping the clause order SQL requires.
                Dim strSql As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] WHERE [fldAccessID] = @fldAccessID ORDER BY " & CheckedAccessOrderBy(strOrderBy)

                Using scnMyConnection As New SqlConnection(g_strConnectionString)
                    scnMyConnection.Open()

                    Using scmdToExecute As New SqlCommand(strSql, scnMyConnection)
                        scmdToExecute.CommandTimeout = 5

                        ' The placeholder name in the text and the parameter name added here must
                        ' be identical, '@fldAccessID', for the value to bind.
                        scmdToExecute.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                        Using sdaMyDataAdapter As New SqlDataAdapter(scmdToExecute)
                            sdaMyDataAdapter.Fill(dsDataSet, "ACCESS")
                        End Using

                    End Using

                    scnMyConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                'Catch ThreadAbortException and allow calling procedure to deal with it.
                LocalTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                'Log error
                LocalTrace.Exception(ex)

                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Uses the caller's connection and leaves its lifetime to the caller. No transaction is
    ''' attached, so this overload cannot run on a connection that has a pending local transaction.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        Using LocalTrace As New TraceObject

            Try

                Dim strSql As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"

                Using scmdToExecute As New SqlCommand(strSql, scConnection)
                    scmdToExecute.CommandTimeout = 5
                    Using sdaMyDataAdapter As New SqlDataAdapter(scmdToExecute)
                        ' If scConnection is closed, the adapter opens it for this call and closes
                        ' it again; if it is open, it stays open afterwards.
                        sdaMyDataAdapter.Fill(dsDataSet, "ACCESS")
                    End Using
                End Using


            Catch exThreadAbort As System.Threading.ThreadAbortException
                'Catch ThreadAbortException and allow calling procedure to deal with it.
                LocalTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                'Log error
                LocalTrace.Exception(ex)

                ' A failure here leaves the caller's connection in whatever state SqlClient left
                ' it, because this method does not close it.
                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Sorted load of every row on the caller's connection; the sort is vetted before the command
    ''' is created.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        Using LocalTrace As New TraceObject

            Try

                Dim strSql As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] ORDER BY " & CheckedAccessOrderBy(strOrderBy)

                Using scmdToExecute As New SqlCommand(strSql, scConnection)
                    scmdToExecute.CommandTimeout = 5
                    Using sdaMyDataAdapter As New SqlDataAdapter(scmdToExecute)
                        ' Rows are appended in ORDER BY order to the ACCESS table of the caller's
                        ' dataset.
                        sdaMyDataAdapter.Fill(dsDataSet, "ACCESS")
                    End Using
                End Using


            Catch exThreadAbort As System.Threading.ThreadAbortException
                'Catch ThreadAbortException and allow calling procedure to deal with it.
                LocalTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                'Log error
                LocalTrace.Exception(ex)

                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Parameter-filtered load on the caller's connection, with no transaction; names must start
    ''' with '@' and match column names.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using LocalTrace As New TraceObject

            Try

                'Build parameter list, command string & add parameters.
                Dim aparamsToAdd As New List(Of String)
                Dim strSql As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each sprmThisParam As SqlParameter In aspParams
                    If Not sprmThisParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmThisParam.ParameterName)
                    aparamsToAdd.Add("[" & sprmThisParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & sprmThisParam.ParameterName)
                Next
                'Add the where clause and combine all the statements in the strSQL string.
                If aparamsToAdd.Count > 0 Then strSql &= " WHERE " & Join(aparamsToAdd.ToArray, " AND ")

                Using scmdToExecute As New SqlCommand(strSql, scConnection)
                    scmdToExecute.CommandTimeout = 5
                    ' The parameters are added to this command only after every name has passed
                    ' the '@' check above.
                    scmdToExecute.Parameters.AddRange(aspParams)
                    Using sdaMyDataAdapter As New SqlDataAdapter(scmdToExecute)
                        ' When no parameters are supplied, the statement has no WHERE clause and
                        ' the whole table is loaded through the caller's connection.
                        sdaMyDataAdapter.Fill(dsDataSet, "ACCESS")
                    End Using
                End Using


            Catch exThreadAbort As System.Threading.ThreadAbortException
                'Catch ThreadAbortException and allow calling procedure to deal with it.
                LocalTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                'Log error
                LocalTrace.Exception(ex)

                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Parameter-filtered, sorted load on the caller's connection. Filter terms are joined with AND
    ''' and followed by the checked ORDER BY.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using LocalTrace As New TraceObject

            Try

                'Build parameter list, command string & add parameters.
                Dim aparamsToAdd As New List(Of String)
                Dim strSql As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each sprmThisParam As SqlParameter In aspParams
                    If Not sprmThisParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmThisParam.ParameterName)
                    aparamsToAdd.Add("[" & sprmThisParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & sprmThisParam.ParameterName)
                Next
                'Add the where clause and combine all the statements in the strSQL string.
                If aparamsToAdd.Count > 0 Then strSql &= " WHERE " & Join(aparamsToAdd.ToArray, " AND ")
                ' An invalid sort raises an exception here, before the command is built on the
                ' caller's connection.
                strSql &= " ORDER BY " & CheckedAccessOrderBy(strOrderBy)

                Using scmdToExecute As New SqlCommand(strSql, scConnection)
                    scmdToExecute.CommandTimeout = 5
                    scmdToExecute.Parameters.AddRange(aspParams)
                    Using sdaMyDataAdapter As New SqlDataAdapter(scmdToExecute)
                        ' As in the other overloads that take a connection, the adapter opens and
                        ' closes the connection only when it arrived closed.
                        sdaMyDataAdapter.Fill(dsDataSet, "ACCESS")
                    End Using
                End Using


            Catch exThreadAbort As System.Threading.ThreadAbortException
                'Catch ThreadAbortException and allow calling procedure to deal with it.
                LocalTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                'Log error
                LocalTrace.Exception(ex)

                ' The wrapped message carries the table name and the original error text, with the
                ' original exception attached as InnerException.
                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using
    End Sub

End Class
