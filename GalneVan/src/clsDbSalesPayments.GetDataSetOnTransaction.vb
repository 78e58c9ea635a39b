' Reads rows of the SalesPayments table into typed data tables and data sets. Each routine builds
' one SELECT over the same three columns, runs it through a SqlDataAdapter, and then either
' returns the result or fills the caller's data set. The variants differ in how the WHERE clause
' is formed: fixed key parameters, equality tests generated from the names of caller-supplied
' SqlParameter objects, or LIKE for string-valued parameters. The Sort variants append an ORDER BY
' that is first checked against a regular expression. Routines given a connection and transaction
' use them as passed, while the Fill routines open and close their own connection from
' g_strConnectionString.
Imports System.Data.SqlClient
Imports Valtatia.Logging
Imports System.Collections.Generic
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbSalesPayments

    ''' <summary>
    ''' This member returns a new data table holding the records returned by our standard select statement for the given primary key.
    ''' </summary>
    ''' <param name="scConnection">Already-open database connection. Connection state will not be modified.</param>
    ''' <param name="stTransaction">(Optional) Transaction in which to perform the operation. May be passed null to not use a transaction.</param>
    ''' <param name="lngfldSaleID">Criteria value for column SalesPayments.fldSaleID, the first column in the table's primary key.. (Long / BIGINT)</param>
    ''' <param name="lngfldPaymentID">Criteria value for column SalesPayments.fldPaymentID, the second column in the table's primary key.. (Long / BIGINT)</param>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
                                        ByVal lngfldSaleID As Long,
                                        ByVal lngfldPaymentID As Long) As clsDtSalesPayments

        ' Declared outside the Try so the Return after End Try can see it. Every path that leaves
        ' the Try without assigning it ends in a throw, so the Return only ever sees a filled
        ' table.
        Dim dtData As clsDtSalesPayments
        ' The trace object spans the whole call, including the Return, so it is disposed only
        ' after the result is ready. Both catch blocks report to it before the exception leaves.
        Using tcTrace As New TraceObject
            Try
                ' Build the SQL statement.
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]" & _
                    " WHERE [fldSaleID] = @fldSaleID" & _
                    " AND [fldPaymentID] = @fldPaymentID"

                ' Passing stTransaction enlists the query in the caller's transaction. Passing
                ' Nothing runs it outside any transaction. Nothing in this routine opens or closes
                ' scConnection itself.
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    ' CommandTimeout is in seconds, so the query may run for up to a minute before
                    ' the provider abandons it, twice the provider's default of 30.
                    cmdToExecute.CommandTimeout = 60

                    ' Declare parameters.
                    ' Set the value for all passed-in fields to filter on.
                    cmdToExecute.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    ' AddWithValue infers the SQL type from the .NET type, so both Long arguments
                    ' are sent as BIGINT values and compared against the two key columns.
                    cmdToExecute.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                    ' Create an instance of the adapter and fill the table.
                    Using adToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' The table is created only once the command and adapter exist. Fill adds
                        ' one row per result row, so a key pair that matches nothing returns an
                        ' empty table rather than Nothing.
                        dtData = New clsDtSalesPayments()
                        ' This uses the DataTable overload of Fill, so the rows go straight into
                        ' the typed table without any data set or table-name mapping.
                        adToFill.Fill(dtData)
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException

                ' ThreadAbortException gets its own handler so it is traced and rethrown as-is by
                ' the bare Throw, keeping its type and stack. Without this, the general handler
                ' below would wrap it in an ApplicationException.
                tcTrace.Exception(exThread)
                Throw

            Catch ex As Exception

                ' Any other failure, including the provider's SqlException, is logged and then
                ' replaced by an ApplicationException. That exception names the routine and table,
                ' appends the original message, and keeps the original as InnerException for
                ' callers that need the SQL error number.
                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: " & _
                    "Error retrieving data from table ""SalesPayments"": " & _
                    ex.Message, ex)
            End Try

            Return dtData
        End Using
    End Function


    ''' <summary>
    ''' Runs the same key query as GetDataTable but appends a caller-supplied ORDER BY. Because the
    ''' WHERE fixes both key columns, the sort only changes the output when that pair matches more
    ''' than one row.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
                                            ByVal lngfldSaleID As Long,
                                            ByVal lngfldPaymentID As Long) As clsDtSalesPayments

        Dim dtData As clsDtSalesPayments
        Using tcTrace As New TraceObject
            Try
                ' Accepts one or more comma-separated names made of word characters, dots and
                ' square brackets, each optionally followed by ASC or DESC in any case. For
                ' example, "fldSaleID desc, [fldPaymentID]" passes. "fldSaleID; x" fails on the
                ' semicolon, and "fldSaleID DOWN" fails because only ASC or DESC may follow a
                ' name. Nothing becomes an empty string, which fails because at least one name
                ' character is required.
                If Not Regex.IsMatch(If(strOrderBy, String.Empty), "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    ' This throw is inside the Try, so the general handler catches it. The caller
                    ' receives the outer ApplicationException, with the "Invalid sort order" text
                    ' repeated in its message and kept in InnerException.
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' Build the SQL statement.
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]" & _
                    " WHERE [fldSaleID] = @fldSaleID" & _
                    " AND [fldPaymentID] = @fldPaymentID" & _
                    " ORDER BY " & strOrderBy

                ' The validated order text has already been concatenated into strSQL. The only
                ' values sent as parameters are the two key columns.
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60

                    ' Declare parameters.
                    ' Set the value for all passed-in fields to filter on.
                    cmdToExecute.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    cmdToExecute.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                    ' Create an instance of the adapter and fill the table.
                    Using adToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dtData = New clsDtSalesPayments()
                        adToFill.Fill(dtData)
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException

                tcTrace.Exception(exThread)
                Throw

            Catch ex As Exception

                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: " & _
                    "Error retrieving data from table ""SalesPayments"": " & _
                    ex.Message, ex)
            End Try

            Return dtData
        End Using
    End Function


    ''' <summary>
    ''' Return a new data set with all available rows in the table SalesPayments.
    ''' </summary>
    ''' <param name="scConnection">Already-open database connection. Connection state will not be modified.</param>
    ''' <param name="stTransaction">(Optional) Transaction in which to perform the operation. May be passed null to not use a transaction.</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsSalesPayments

        ' This variant has no WHERE clause, so every row of the table is loaded into memory in one
        ' call.
        Dim dsToFill As clsDsSalesPayments
        Using tcTrace As New TraceObject
            Try
                ' Create a new data set to fill.
                ' Build the SQL statement.
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60

                    ' Fill the table.
                    Using adToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsToFill = New clsDsSalesPayments
                        ' The table-name argument maps the result set to the data set table named
                        ' SalesPayments. If the typed data set already defines that table, rows
                        ' land in its columns; otherwise the adapter creates the table from the
                        ' result's schema.
                        adToFill.Fill(dsToFill, "SalesPayments")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException

                tcTrace.Exception(exThread)
                Throw

            Catch ex As Exception

                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: " & _
                    "Error retrieving data from table ""SalesPayments"": " & _
                    ex.Message, ex)
            End Try

            Return dsToFill
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole table like the two-argument GetDataSet, but in the validated order given by
    ''' strOrderBy. A value rejected by the check below throws before any command is created.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsSalesPayments

        Dim dsToFill As clsDsSalesPayments
        Using tcTrace As New TraceObject
            Try
                ' This is the same pattern used by every Sort routine in this class, so a change
                ' to the accepted syntax has to be made in each copy.
                If Not Regex.IsMatch(If(strOrderBy, String.Empty), "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' Create a new data set to fill.
                ' Build the SQL statement.
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments] ORDER BY " & strOrderBy

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60

                    ' Fill the table.
                    Using adToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsToFill = New clsDsSalesPayments
                        adToFill.Fill(dsToFill, "SalesPayments")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException

                tcTrace.Exception(exThread)
                Throw

            Catch ex As Exception

                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: " & _
                    "Error retrieving data from table ""SalesPayments"": " & _
                    ex.Message, ex)
            End Try

            Return dsToFill
        End Using
    End Function

    ''' <summary>
    ''' Builds a filter from the supplied parameters: each parameter's name, minus the '@', is used
    ''' as a column name and tested for equality with that parameter's value. All tests are ANDed
    ''' together.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
                                      ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesPayments

        Dim dsToFill As clsDsSalesPayments
        Using tcTrace As New TraceObject
            Try
                ' Create selection criteria
                Dim lstCriteria As New List(Of String)
                Dim paramCriteria As SqlParameter

                ' Build the SQL statement.
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                ' The loop only reads names to build text; the parameter objects themselves are
                ' attached to the command later, after the SQL is complete.
                For Each paramCriteria In aspParams
                    ' A name such as "fldSaleID" without the leading '@' stops the call before any
                    ' SQL is sent. The message goes through the general handler like every other
                    ' failure here.
                    If Not paramCriteria.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramCriteria.ParameterName)
                    End If

                    ' Example: a parameter named "@fldSaleID" produces "[fldSaleID] = @fldSaleID".
                    ' Trim strips '@' from both ends, so the bracketed part must spell a real
                    ' column exactly. A value of DBNull.Value gives "= NULL", which matches no
                    ' rows under standard SQL comparison.
                    lstCriteria.Add("[" & paramCriteria.ParameterName.Trim(New Char() {"@"c}) & "] = " & paramCriteria.ParameterName)
                Next
                ' With an empty ParamArray no WHERE is added, and the call returns the whole table
                ' just like the two-argument GetDataSet.
                If lstCriteria.Count > 0 Then
                    ' Example: parameters @fldSaleID and @fldPaymentID give "WHERE [fldSaleID] =
                    ' @fldSaleID AND [fldPaymentID] = @fldPaymentID". There is no OR form.
                    strSQL &= " WHERE " & Join(lstCriteria.ToArray(), " AND ")
                End If
                ' The placeholders in strSQL are the exact parameter names, so adding the same
                ' array to the command lines each value up with its placeholder.
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60

                    ' Add the parameters.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Fill the table.
                    Using adToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsToFill = New clsDsSalesPayments
                        adToFill.Fill(dsToFill, "SalesPayments")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException

                tcTrace.Exception(exThread)
                Throw

            Catch ex As Exception

                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: " & _
                    "Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return dsToFill
        End Using
    End Function

    ''' <summary>
    ''' Combines the parameter-driven equality filter of GetDataSet with a validated ORDER BY placed
    ''' after it.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
                                          ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesPayments

        Dim dsToFill As clsDsSalesPayments
        Using tcTrace As New TraceObject
            Try
                ' Create selection criteria
                Dim lstCriteria As New List(Of String)
                Dim paramCriteria As SqlParameter

                ' Build the SQL statement.
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                ' Criteria are built first, so a parameter missing its '@' is reported before a
                ' bad sort order when a call has both problems.
                For Each paramCriteria In aspParams
                    If Not paramCriteria.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramCriteria.ParameterName)
                    End If

                    lstCriteria.Add("[" & paramCriteria.ParameterName.Trim(New Char() {"@"c}) & "] = " & paramCriteria.ParameterName)
                Next
                If lstCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstCriteria.ToArray(), " AND ")
                End If
                ' The check runs against the raw strOrderBy, before it is appended. Surrounding
                ' whitespace is allowed by the pattern and passes through into the SQL unchanged.
                If Not Regex.IsMatch(If(strOrderBy, String.Empty), "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' Appended after the WHERE clause, because SQL requires ORDER BY to follow the
                ' filter. Example: "... WHERE [fldSaleID] = @fldSaleID ORDER BY fldPaymentID
                ' DESC".
                strSQL &= " ORDER BY " & strOrderBy
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60

                    ' Add the parameters.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Fill the table.
                    Using adToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsToFill = New clsDsSalesPayments
                        adToFill.Fill(dsToFill, "SalesPayments")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException

                tcTrace.Exception(exThread)
                Throw

            Catch ex As Exception

                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: " & _
                    "Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return dsToFill
        End Using
    End Function

    ''' <summary>
    ''' Works like the parameter-driven GetDataSet, except that parameters whose value is a String
    ''' are compared with LIKE. All other parameters still use equality.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
                                          ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesPayments

        Dim dsToFill As clsDsSalesPayments
        Using tcTrace As New TraceObject
            Try
                ' Create selection criteria
                Dim lstCriteria As New List(Of String)
                Dim paramCriteria As SqlParameter

                ' Build the SQL statement.
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                ' The '@' rule is checked before the value type is looked at, so a misnamed
                ' parameter fails whatever its value.
                For Each paramCriteria In aspParams
                    If Not paramCriteria.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramCriteria.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' declared SqlDbType. A parameter typed as NVarChar but holding Nothing or
                    ' DBNull.Value takes the equality branch.
                    If TypeOf paramCriteria.Value Is String Then
                        ' Example: "@fldSaleID" holding the string "12%" becomes "[fldSaleID] LIKE
                        ' @fldSaleID". No wildcards are added here, so a string without '%' or '_'
                        ' acts as an exact pattern. The caller supplies any wildcards.
                        lstCriteria.Add("[" & paramCriteria.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & paramCriteria.ParameterName)
                    Else
                        ' Example: "@fldPaymentID" holding the Long 7 becomes "[fldPaymentID] =
                        ' @fldPaymentID", just as in the non-Like routines.
                        lstCriteria.Add("[" & paramCriteria.ParameterName.Trim(New Char() {"@"c}) & "] = " & paramCriteria.ParameterName)
                    End If
                Next
                If lstCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstCriteria.ToArray(), " AND ")
                End If
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60

                    ' Add the parameters.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Fill the table.
                    Using adToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsToFill = New clsDsSalesPayments
                        adToFill.Fill(dsToFill, "SalesPayments")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException

                tcTrace.Exception(exThread)
                Throw

            Catch ex As Exception

                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: " & _
                    "Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return dsToFill
        End Using
    End Function

    ''' <summary>
    ''' Adds a validated ORDER BY to the LIKE-or-equality filter of GetDataSetLike. Sort validation
    ''' happens only after the filter text has been built.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
                                              ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesPayments

        Dim dsToFill As clsDsSalesPayments
        Using tcTrace As New TraceObject
            Try
                ' Create selection criteria
                Dim lstCriteria As New List(Of String)
                Dim paramCriteria As SqlParameter

                ' Build the SQL statement.
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                For Each paramCriteria In aspParams
                    If Not paramCriteria.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramCriteria.ParameterName)
                    End If
                    If TypeOf paramCriteria.Value Is String Then
                        lstCriteria.Add("[" & paramCriteria.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & paramCriteria.ParameterName)
                    Else
                        lstCriteria.Add("[" & paramCriteria.ParameterName.Trim(New Char() {"@"c}) & "] = " & paramCriteria.ParameterName)
                    End If
                Next
                If lstCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstCriteria.ToArray(), " AND ")
                End If
                ' With no parameters the WHERE is skipped, so the result is the whole table in the
                ' requested order.
                If Not Regex.IsMatch(If(strOrderBy, String.Empty), "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                strSQL &= " ORDER BY " & strOrderBy
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60

                    ' Add the parameters.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Fill the table.
                    Using adToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsToFill = New clsDsSalesPayments
                        adToFill.Fill(dsToFill, "SalesPayments")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException

                tcTrace.Exception(exThread)
                Throw

            Catch ex As Exception

                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: " & _
                    "Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return dsToFill
        End Using
    End Function

    ''' <summary>
    ''' Create a new dataset with just one record based on the primary key fields.
    ''' </summary>
    ''' <param name="scConnection">Already-open database connection. Connection state will not be modified.</param>
    ''' <param name="stTransaction">(Optional) Transaction in which to perform the operation. May be passed null to not use a transaction.</param>
    ''' <param name="lngfldSaleID">Criteria value for column SalesPayments.fldSaleID, the first column in the table's primary key.. (Long / BIGINT)</param>
    ''' <param name="lngfldPaymentID">Criteria value for column SalesPayments.fldPaymentID, the second column in the table's primary key.. (Long / BIGINT)</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
                                      ByVal lngfldSaleID As Long,
                                      ByVal lngfldPaymentID As Long) As clsDsSalesPayments

        ' Same key query as GetDataTable, but the rows go into the SalesPayments table of a typed
        ' data set rather than a standalone table.
        Dim dsToFill As clsDsSalesPayments
        Using tcTrace As New TraceObject
            Try
                ' Build the SQL statement.
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]" & _
                    " WHERE [fldSaleID] = @fldSaleID" & _
                    " AND [fldPaymentID] = @fldPaymentID"

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60

                    ' Declare parameters.
                    ' Set the value for all passed-in fields to filter on.
                    cmdToExecute.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    cmdToExecute.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                    ' Create an instance of the adapter and fill the table.
                    Using adToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsToFill = New clsDsSalesPayments()
                        ' No match leaves the SalesPayments table empty; the data set itself is
                        ' still returned, never Nothing.
                        adToFill.Fill(dsToFill, "SalesPayments")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException

                tcTrace.Exception(exThread)
                Throw

            Catch ex As Exception

                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: " & _
                    "Error retrieving data from table ""SalesPayments"": " & _
                    ex.Message, ex)
            End Try

            Return dsToFill
        End Using
    End Function

    ''' <summary>
    ''' Create a new dataset with just one record based on the primary key fields.
    ''' </summary>
    ''' <param name="scConnection">Already-open database connection. Connection state will not be modified.</param>
    ''' <param name="stTransaction">(Optional) Transaction in which to perform the operation. May be passed null to not use a transaction.</param>
    ''' <param name="lngfldSaleID">Criteria value for column SalesPayments.fldSaleID, the first column in the table's primary key.. (Long / BIGINT)</param>
    ''' <param name="lngfldPaymentID">Criteria value for column SalesPayments.fldPaymentID, the second column in the table's primary key.. (Long / BIGINT)</param>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
                                     ByVal lngfldSaleID As Long,
                                        ByVal lngfldPaymentID As Long) As clsDsSalesPayments

        ' Runs the same query as the key-based GetDataSet. Only the routine name in the error
        ' message differs, so callers may use either overload.
        Dim dsToFill As clsDsSalesPayments
        Using tcTrace As New TraceObject
            Try
                ' Build the SQL statement.
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]" & _
                    " WHERE [fldSaleID] = @fldSaleID" & _
                    " AND [fldPaymentID] = @fldPaymentID"

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60

                    ' Declare parameters.
                    ' Set the value for all passed-in fields to filter on.
                    cmdToExecute.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    cmdToExecute.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                    ' Create an instance of the adapter and fill the table.
                    Using adToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsToFill = New clsDsSalesPayments()
                        adToFill.Fill(dsToFill, "SalesPayments")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException

                tcTrace.Exception(exThread)
                Throw

            Catch ex As Exception

                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetRecord: " & _
                    "Error retrieving data from table ""SalesPayments"": " & _
                    ex.Message, ex)
            End Try

            Return dsToFill
        End Using
    End Function

    ''' <summary>
    ''' Despite its name, nothing limits the result to one row. If the parameters do not pin both
    ''' key columns, every matching row is returned, and with no parameters the whole table is
    ''' returned.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
                                     ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesPayments

        Dim dsToFill As clsDsSalesPayments
        Using tcTrace As New TraceObject
            Try
                ' Create selection criteria
                Dim lstCriteria As New List(Of String)
                Dim paramCriteria As SqlParameter

                ' Build the SQL statement.
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                For Each paramCriteria In aspParams
                    If Not paramCriteria.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramCriteria.ParameterName)
                    End If

                    ' The same name-to-column rule as GetDataSet applies: "@fldPaymentID" yields
                    ' "[fldPaymentID] = @fldPaymentID".
                    lstCriteria.Add("[" & paramCriteria.ParameterName.Trim(New Char() {"@"c}) & "] = " & paramCriteria.ParameterName)
                Next
                If lstCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstCriteria.ToArray(), " AND ")
                End If
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60

                    ' Add the parameters.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Fill the table.
                    Using adToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsToFill = New clsDsSalesPayments
                        adToFill.Fill(dsToFill, "SalesPayments")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException

                tcTrace.Exception(exThread)
                Throw

            Catch ex As Exception

                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetRecord: " & _
                    "Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return dsToFill
        End Using
    End Function

    ''' <summary>
    ''' Like GetRecord, but String-valued parameters are matched with LIKE. A single wildcard value
    ''' can therefore return many rows.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
                                         ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesPayments

        Dim dsToFill As clsDsSalesPayments
        Using tcTrace As New TraceObject
            Try
                ' Create selection criteria
                Dim lstCriteria As New List(Of String)
                Dim paramCriteria As SqlParameter

                ' Build the SQL statement.
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                For Each paramCriteria In aspParams
                    If Not paramCriteria.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramCriteria.ParameterName)
                    End If
                    ' As in GetDataSetLike, the runtime type of Value decides between LIKE and
                    ' equality for each parameter separately.
                    If TypeOf paramCriteria.Value Is String Then
                        lstCriteria.Add("[" & paramCriteria.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & paramCriteria.ParameterName)
                    Else
                        lstCriteria.Add("[" & paramCriteria.ParameterName.Trim(New Char() {"@"c}) & "] = " & paramCriteria.ParameterName)
                    End If
                Next
                If lstCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstCriteria.ToArray(), " AND ")
                End If
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60

                    ' Add the parameters.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Fill the table.
                    Using adToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsToFill = New clsDsSalesPayments
                        adToFill.Fill(dsToFill, "SalesPayments")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException

                tcTrace.Exception(exThread)
                Throw

            Catch ex As Exception

                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetRecord: " & _
                    "Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return dsToFill
        End Using
    End Function

    ''' <summary>
    ''' Fill-only function. Opens its own connection to the database.
    ''' </summary>
    ''' <param name="dsDataSet">Existing data set to fill with rows found.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

        ' Takes no connection or transaction. It opens a fresh connection from the shared
        ' connection string, so the read is never part of any caller's transaction.
        Using tcTrace As New TraceObject
            Try
                ' Build the SQL statement.
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"

                ' Create a new SQL connection.
                Using sqlConnection As SqlConnection = New SqlConnection(g_strConnectionString)

                    ' Open the SQL connection and fill the table.
                    sqlConnection.Open()

                    ' The command is built without a transaction argument, matching the private
                    ' connection opened just above.
                    Using sqlCommand As SqlCommand = New SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 60

                        Using sqlAdapter As SqlDataAdapter = New SqlDataAdapter(sqlCommand)
                            ' Rows are added to the caller's SalesPayments table, or that table is
                            ' created if absent. If the table has a primary key, rows with
                            ' existing keys are refreshed in place; without one, repeated calls
                            ' append duplicates.
                            sqlAdapter.Fill(dsDataSet, "SalesPayments")
                        End Using
                    End Using

                    ' Closing here is explicit, but the enclosing Using also disposes the
                    ' connection. The connection is therefore released even when Fill throws
                    ' before this line.
                    sqlConnection.Close()
                End Using

            Catch exThread As System.Threading.ThreadAbortException

                tcTrace.Exception(exThread)
                Throw

            Catch ex As Exception

                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Fill: " & _
                    "Error retrieving data from table ""SalesPayments"": " & _
                    ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The sorted counterpart of the one-argument Fill. It uses its own connection and appends rows
    ''' into the caller's data set in the requested order.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

        Using tcTrace As New TraceObject
            Try
                ' Validation runs before the connection is created, so a rejected sort order never
                ' opens a database connection.
                If Not Regex.IsMatch(If(strOrderBy, String.Empty), "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' Build the SQL statement.
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments] ORDER BY " & strOrderBy

                ' Create a new SQL connection.
                Using sqlConnection As SqlConnection = New SqlConnection(g_strConnectionString)

                    ' Open the SQL connection and fill the table.
                    sqlConnection.Open()

                    Using sqlCommand As SqlCommand = New SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 60

                        Using sqlAdapter As SqlDataAdapter = New SqlDataAdapter(sqlCommand)
                            ' The ORDER BY sets the order in which rows arrive. Rows already in
                            ' the table from earlier calls keep their positions ahead of the new
                            ' ones.
                            sqlAdapter.Fill(dsDataSet, "SalesPayments")
                        End Using
                    End Using

                    sqlConnection.Close()
                End Using

            Catch exThread As System.Threading.ThreadAbortException

                tcTrace.Exception(exThread)
                Throw

            Catch ex As Exception

                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Fill: " & _
                    "Error retrieving data from table ""SalesPayments"": " & _
                    ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Parameter-driven equality fill that opens its own connection. The criteria rules match
    ''' GetDataSet, and the results are added to the caller's data set.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet,
                           ByVal ParamArray aspParams() As SqlParameter)

        Using tcTrace As New TraceObject
            Try
                ' Create selection criteria
                Dim lstCriteria As New List(Of String)
                Dim paramCriteria As SqlParameter

                ' Build the SQL statement.
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                ' The whole WHERE clause is built before any connection exists, so a parameter
                ' missing its '@' fails without touching the database.
                For Each paramCriteria In aspParams
                    If Not paramCriteria.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramCriteria.ParameterName)
                    End If

                    lstCriteria.Add("[" & paramCriteria.ParameterName.Trim(New Char() {"@"c}) & "] = " & paramCriteria.ParameterName)
                Next
                ' No parameters means no WHERE, so the call fills the data set with every row,
                ' just as the one-argument Fill does.
                If lstCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstCriteria.ToArray(), " AND ")
                End If

                ' Create a new SQL connection.
                Using sqlConnection As SqlConnection = New SqlConnection(g_strConnectionString)

                    ' Open the SQL connection and fill the table.
                    sqlConnection.Open()

                    ' The caller's parameter objects are attached to this command, so their names
                    ' must match the placeholders written into strSQL above.
                    Using sqlCommand As SqlCommand = New SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 60

                        ' Add the parameters.
                        sqlCommand.Parameters.AddRange(aspParams)

                        Using sqlAdapter As SqlDataAdapter = New SqlDataAdapter(sqlCommand)
                            sqlAdapter.Fill(dsDataSet, "SalesPayments")
                        End Using
                    End Using

                    ' As in the other Fill routines, the Using block still disposes the connection
                    ' if the adapter throws before this Close is reached.
                    sqlConnection.Close()
                End Using

            Catch exThread As System.Threading.ThreadAbortException

                tcTrace.Exception(exThread)
                Throw

            Catch ex As Exception

                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Fill: " & _
                    "Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
