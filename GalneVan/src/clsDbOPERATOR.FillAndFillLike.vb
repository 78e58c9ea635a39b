' Loads rows of the OPERATOR table into a caller's DataSet through a family of shared overloads
' that differ only in how the SELECT text is built and which connection or transaction runs it.
' Every overload selects the same ten columns, runs the command through a SqlDataAdapter into a
' DataTable named "OPERATOR" with a five-second timeout, and wraps the work in a TraceObject using
' block. Filters come either from one Short operator code bound as @fldOperatorCode, or from a
' ParamArray of SqlParameters whose names, minus the '@', become column names in an AND-joined
' WHERE clause; the Like variants switch string-valued parameters to LIKE. Sort variants append
' the caller's text after ORDER BY. Any failure other than a thread abort reaches the caller as an
' ApplicationException that keeps the original as its InnerException.
#Region " Imports "

Imports System.Data.SqlClient
Imports GalneVan.modPerformance

#End Region

Partial Public NotInheritable Class clsDbOPERATOR

#Region " Fill "

    ''' <summary>
    ''' Fills the specified DataSet with records from the OPERATOR table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <exception cref="ApplicationException">Rethrown.</exception>
    ''' <remarks>
    ''' Creates a new SqlConnection based on the ConnectionString.
    ''' </remarks>
    Friend Shared Overloads Sub FillSort(ByVal dsDataSet As DataSet, _
                                         ByVal strOrderBy As String, _
                                         ByVal shtfldOperatorCode As Short)
        ' Of these overloads, only this one builds and opens its own connection, from the shared
        ' g_strConnectionString; all the others run on a connection the caller supplies and leave
        ' its lifetime to the caller.
        Using oTrace As New TraceObject()
            Try
                ' strOrderBy is appended as raw text, so it must already be valid T-SQL sort text
                ' such as "[fldOperatorName] DESC"; an empty string leaves a bare ORDER BY, the
                ' server rejects the statement, and the caller receives the wrapped
                ' ApplicationException.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR] WHERE [fldOperatorCode] = @fldOperatorCode ORDER BY " & strOrderBy
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is opened before the command is built, and the Using block
                    ' disposes it even when Fill throws, so no connection is left behind on
                    ' failure.
                    scConnection.Open()
                    Using cmSQL As New SqlCommand(strSQL, scConnection)
                        ' Five seconds rather than the ADO.NET default of 30; a query that runs
                        ' longer raises a SqlException, which the general Catch below wraps.
                        cmSQL.CommandTimeout = 5
                        ' AddWithValue infers SmallInt from the Short, so the key is compared as a
                        ' typed parameter rather than spliced into the text; for example, passing
                        ' 7 returns only rows whose fldOperatorCode equals 7.
                        cmSQL.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        Using daAdapter As New SqlDataAdapter(cmSQL)
                            ' Fill adds rows to the DataSet table named OPERATOR, creating it with
                            ' these ten columns if it is absent. Rows already in that table from
                            ' an earlier call stay there: new rows are appended, or merged by key
                            ' when the DataTable defines a primary key, so callers wanting only
                            ' this result must clear the table first.
                            daAdapter.Fill(dsDataSet, "OPERATOR")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch eError As Threading.ThreadAbortException
                ' A thread abort is handed to the trace object and rethrown unchanged; this Catch
                ' must stay ahead of the general one, which would otherwise wrap it in an
                ' ApplicationException.
                oTrace.Exception(eError)
                Throw
            Catch eError As Exception
                oTrace.Exception(eError)
                ' Every other failure, including SqlException, timeouts and connection errors, is
                ' traced and then replaced by an ApplicationException whose message names the
                ' table and whose InnerException keeps the original for diagnosis.
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & eError.Message, eError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified DataSet with records from the OPERATOR table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">An existing database connection.</param>
    ''' <exception cref="ApplicationException">Rethrown.</exception>
    Friend Shared Overloads Sub Fill(ByVal dsDataSet As DataSet, _
                                     ByVal scConnection As SqlConnection)
        ' Runs on the caller's connection without opening, closing or disposing it;
        ' SqlDataAdapter.Fill opens a closed connection for the duration of the call and closes it
        ' again, while an already open connection is left open.
        Using oTrace As New TraceObject()
            Try
                ' No WHERE and no ORDER BY, so every row is returned in whatever order the server
                ' produces.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"
                ' No transaction is attached; on a connection with a pending local transaction
                ' SqlClient rejects the command, so the SqlTransaction overloads further down must
                ' be used there.
                Using cmSQL As New SqlCommand(strSQL, scConnection)
                    cmSQL.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(cmSQL)
                        daAdapter.Fill(dsDataSet, "OPERATOR")
                    End Using
                End Using
            Catch eError As Threading.ThreadAbortException
                oTrace.Exception(eError)
                Throw
            Catch eError As Exception
                oTrace.Exception(eError)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & eError.Message, eError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified DataSet with records from the OPERATOR table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">An existing database connection.</param>
    ''' <exception cref="ApplicationException">Rethrown.</exception>
    Friend Shared Overloads Sub FillSort(ByVal dsDataSet As DataSet, _
                                         ByVal strOrderBy As String, _
                                         ByVal scConnection As SqlConnection)
        ' Unfiltered read of the whole table on the caller's connection, sorted by the caller's
        ' text.
        Using oTrace As New TraceObject()
            Try
                ' The same raw-text rule for strOrderBy applies here: it must be complete sort
                ' text, and an empty value makes the statement fail.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR] ORDER BY " & strOrderBy
                Using cmSQL As New SqlCommand(strSQL, scConnection)
                    cmSQL.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(cmSQL)
                        daAdapter.Fill(dsDataSet, "OPERATOR")
                    End Using
                End Using
            Catch eError As Threading.ThreadAbortException
                oTrace.Exception(eError)
                Throw
            Catch eError As Exception
                oTrace.Exception(eError)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & eError.Message, eError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified DataSet with records from the OPERATOR table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">An existing database connection.</param>
    ''' <param name="aspParams">The parameters to use when filling the DataSet.</param>
    ''' <exception cref="ApplicationException">Rethrown.</exception>
    Friend Shared Overloads Sub Fill(ByVal dsDataSet As DataSet, _
                                     ByVal scConnection As SqlConnection, _
                                     ByVal ParamArray aspParams() As SqlParameter)
        ' Builds the WHERE clause from the parameters themselves, so a caller filters on any
        ' OPERATOR column by naming a parameter after it, with no per-column overload.
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aWhereList As New Generic.List(Of String)
                Dim oParam As SqlParameter

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

                ' Each parameter contributes one equality term. For example, parameters named
                ' @fldOperatorActive and @fldOperatorMaster produce WHERE [fldOperatorActive] =
                ' @fldOperatorActive AND [fldOperatorMaster] = @fldOperatorMaster.
                For Each oParam In aspParams
                    ' The parameter name doubles as the column name, so it must start with '@' and
                    ' match an OPERATOR column. This throw sits inside the Try, so the caller sees
                    ' it wrapped in the outer ApplicationException, with this one as
                    ' InnerException. A Nothing entry in the array fails on this line with a
                    ' NullReferenceException, which is wrapped the same way.
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    ' Trim strips '@' from both ends, so '@fldOperatorName' becomes
                    ' [fldOperatorName], while the untrimmed name stays on the right-hand side to
                    ' bind the value.
                    aWhereList.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                Next
                ' With no parameters the list stays empty, no WHERE is added, and the query
                ' returns every row.
                If aWhereList.Count > 0 Then strSQL &= " WHERE " & Join(aWhereList.ToArray, " AND ")

                Using cmSQL As New SqlCommand(strSQL, scConnection)
                    cmSQL.CommandTimeout = 5
                    ' The caller's SqlParameter objects are attached to this command. A
                    ' SqlParameter can belong to only one collection at a time, so instances
                    ' already added to another command make AddRange throw.
                    cmSQL.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmSQL)
                        daAdapter.Fill(dsDataSet, "OPERATOR")
                    End Using
                End Using
            Catch eError As Threading.ThreadAbortException
                oTrace.Exception(eError)
                Throw
            Catch eError As Exception
                oTrace.Exception(eError)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & eError.Message, eError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified DataSet with records from the OPERATOR table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">An existing database connection.</param>
    ''' <param name="aspParams">The parameters to use when filling the DataSet.</param>
    ''' <exception cref="ApplicationException">Rethrown.</exception>
    Friend Shared Overloads Sub FillSort(ByVal dsDataSet As DataSet, _
                                         ByVal strOrderBy As String, _
                                         ByVal scConnection As SqlConnection, _
                                         ByVal ParamArray aspParams() As SqlParameter)
        ' Same WHERE construction as the ParamArray Fill, followed by the caller's sort text.
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aWhereList As New Generic.List(Of String)
                Dim oParam As SqlParameter

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

                ' Each '@'-prefixed name becomes an equality term on the column of the same name,
                ' joined with AND below.
                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    aWhereList.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                Next
                If aWhereList.Count > 0 Then strSQL &= " WHERE " & Join(aWhereList.ToArray, " AND ")
                ' The sort is appended after the WHERE so the statement keeps SELECT ... WHERE ...
                ' ORDER BY order. For example, @fldOperatorActive with "[fldOperatorName]" ends
                ' the text with WHERE [fldOperatorActive] = @fldOperatorActive ORDER BY
                ' [fldOperatorName].
                strSQL &= " ORDER BY " & strOrderBy

                Using cmSQL As New SqlCommand(strSQL, scConnection)
                    cmSQL.CommandTimeout = 5
                    ' The same parameter objects that named the columns above now supply the
                    ' values, so each name in the SQL text has exactly one matching parameter.
                    cmSQL.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmSQL)
                        daAdapter.Fill(dsDataSet, "OPERATOR")
                    End Using
                End Using
            Catch eError As Threading.ThreadAbortException
                oTrace.Exception(eError)
                Throw
            Catch eError As Exception
                oTrace.Exception(eError)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & eError.Message, eError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified DataSet with records from the OPERATOR table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">An existing database connection.</param>
    ''' <param name="aspParams">The parameters to use when filling the DataSet.</param>
    ''' <exception cref="ApplicationException">Rethrown.</exception>
    Friend Shared Overloads Sub FillLike(ByVal dsDataSet As DataSet, _
                                         ByVal scConnection As SqlConnection, _
                                         ByVal ParamArray aspParams() As SqlParameter)
        ' Like the ParamArray Fill, except that string-valued parameters are matched with LIKE,
        ' which lets callers search on partial text.
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aWhereList As New Generic.List(Of String)
                Dim oParam As SqlParameter

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    ' The operator is chosen by the runtime type of Value. A String such as "Sm%"
                    ' on @fldOperatorName gives [fldOperatorName] LIKE @fldOperatorName, matching
                    ' names that start with Sm; any % or _ inside a string value acts as a
                    ' wildcard, and a string without wildcards matches as plain equality would.
                    If TypeOf oParam.Value Is String Then
                        aWhereList.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
                    Else
                        ' Values of other types, such as a Short code or a Boolean flag, fall
                        ' through to equality. DBNull.Value is not a String either, so it lands
                        ' here, and under the default ANSI_NULLS setting = NULL matches no rows.
                        aWhereList.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                    End If
                Next
                ' Terms are joined with AND, so every LIKE and equality condition must hold for a
                ' row to be returned.
                If aWhereList.Count > 0 Then strSQL &= " WHERE " & Join(aWhereList.ToArray, " AND ")

                Using cmSQL As New SqlCommand(strSQL, scConnection)
                    cmSQL.CommandTimeout = 5
                    cmSQL.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmSQL)
                        daAdapter.Fill(dsDataSet, "OPERATOR")
                    End Using
                End Using
            Catch eError As Threading.ThreadAbortException
                oTrace.Exception(eError)
                Throw
            Catch eError As Exception
                oTrace.Exception(eError)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & eError.Message, eError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified DataSet with records from the OPERATOR table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">An existing database connection.</param>
    ''' <param name="aspParams">The parameters to use when filling the DataSet.</param>
    ''' <exception cref="ApplicationException">Rethrown.</exception>
    Friend Shared Overloads Sub FillLikeSort(ByVal dsDataSet As DataSet, _
                                         ByVal strOrderBy As String, _
                                         ByVal scConnection As SqlConnection, _
                                         ByVal ParamArray aspParams() As SqlParameter)
        ' Combines the LIKE-or-equality filter of FillLike with the caller's sort text.
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aWhereList As New Generic.List(Of String)
                Dim oParam As SqlParameter

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    ' As in FillLike, only a String value selects LIKE. A numeric value stored as
                    ' a string would therefore also be compared with LIKE.
                    If TypeOf oParam.Value Is String Then
                        aWhereList.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
                    Else
                        aWhereList.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                    End If
                Next
                If aWhereList.Count > 0 Then strSQL &= " WHERE " & Join(aWhereList.ToArray, " AND ")
                ' Appended after any WHERE clause; with no parameters the text is simply the full
                ' SELECT followed by ORDER BY and strOrderBy.
                strSQL &= " ORDER BY " & strOrderBy

                Using cmSQL As New SqlCommand(strSQL, scConnection)
                    cmSQL.CommandTimeout = 5
                    ' Parameters are bound after the SQL text is final, so the names used in the
                    ' WHERE terms resolve to these values.
                    cmSQL.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmSQL)
                        daAdapter.Fill(dsDataSet, "OPERATOR")
                    End Using
                End Using
            Catch eError As Threading.ThreadAbortException
                oTrace.Exception(eError)
                Throw
            Catch eError As Exception
                oTrace.Exception(eError)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & eError.Message, eError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified DataSet with records from the OPERATOR table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">An existing database connection.</param>
    ''' <param name="shtfldOperatorCode">[Size:2; NULLS:No; PK:Yes]</param>
    ''' <exception cref="ApplicationException">Rethrown.</exception>
    Friend Shared Overloads Sub Fill(ByVal dsDataSet As DataSet, _
                                     ByVal scConnection As SqlConnection, _
                                     ByVal shtfldOperatorCode As Short)
        ' Single-key lookup on the caller's connection.
        Using oTrace As New TraceObject()
            Try
                ' Fixed text with one bound parameter; the key never enters the SQL string.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR] WHERE [fldOperatorCode] = @fldOperatorCode"
                Using cmSQL As New SqlCommand(strSQL, scConnection)
                    cmSQL.CommandTimeout = 5
                    ' Bound as SmallInt from the Short; a code with no matching row leaves the
                    ' DataSet table without new rows rather than raising an error.
                    cmSQL.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    Using daAdapter As New SqlDataAdapter(cmSQL)
                        daAdapter.Fill(dsDataSet, "OPERATOR")
                    End Using
                End Using
            Catch eError As Threading.ThreadAbortException
                oTrace.Exception(eError)
                Throw
            Catch eError As Exception
                oTrace.Exception(eError)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & eError.Message, eError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified DataSet with records from the OPERATOR table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">An existing database connection.</param>
    ''' <param name="shtfldOperatorCode">[Size:2; NULLS:No; PK:Yes]</param>
    ''' <exception cref="ApplicationException">Rethrown.</exception>
    Friend Shared Overloads Sub FillSort(ByVal dsDataSet As DataSet, _
                                         ByVal strOrderBy As String, _
                                         ByVal scConnection As SqlConnection, _
                                         ByVal shtfldOperatorCode As Short)
        ' Keyed lookup on the caller's connection with caller-supplied sort text.
        Using oTrace As New TraceObject()
            Try
                ' With a key filter the result is already limited to rows for that code; the sort
                ' text applies only among those rows.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR] WHERE [fldOperatorCode] = @fldOperatorCode ORDER BY " & strOrderBy
                Using cmSQL As New SqlCommand(strSQL, scConnection)
                    cmSQL.CommandTimeout = 5
                    ' The parameter name here must match the @fldOperatorCode placeholder in the
                    ' fixed text above.
                    cmSQL.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    Using daAdapter As New SqlDataAdapter(cmSQL)
                        daAdapter.Fill(dsDataSet, "OPERATOR")
                    End Using
                End Using
            Catch eError As Threading.ThreadAbortException
                oTrace.Exception(eError)
                Throw
            Catch eError As Exception
                oTrace.Exception(eError)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & eError.Message, eError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified DataSet with records from the OPERATOR table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">An existing database connection.</param>
    ''' <param name="stTransaction">An active SQL Transaction.</param>
    ''' <exception cref="ApplicationException">Rethrown.</exception>
    Friend Shared Overloads Sub Fill(ByVal dsDataSet As DataSet, _
                                     ByVal scConnection As SqlConnection, _
                                     ByVal stTransaction As SqlTransaction)
        ' Reads the whole table inside the caller's open transaction, for callers that already
        ' hold one on this connection.
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"
                ' Enlists the command in stTransaction, which must belong to scConnection. The
                ' read therefore sees that transaction's own uncommitted changes and works under
                ' its isolation level.
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(cmSQL)
                        ' The connection must already be open for the transaction to exist, so the
                        ' adapter leaves it open, and commit or rollback stays with the caller.
                        daAdapter.Fill(dsDataSet, "OPERATOR")
                    End Using
                End Using
            Catch eError As Threading.ThreadAbortException
                oTrace.Exception(eError)
                Throw
            Catch eError As Exception
                oTrace.Exception(eError)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & eError.Message, eError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified DataSet with records from the OPERATOR table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">An existing database connection.</param>
    ''' <param name="stTransaction">An active SQL Transaction.</param>
    ''' <exception cref="ApplicationException">Rethrown.</exception>
    Friend Shared Overloads Sub FillSort(ByVal dsDataSet As DataSet, _
                                     ByVal strOrderBy As String, _
                                     ByVal scConnection As SqlConnection, _
                                     ByVal stTransaction As SqlTransaction)
        ' Transactional, unfiltered read sorted by the caller's text.
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR] ORDER BY " & strOrderBy
                ' Passing the transaction is what lets this command run on a connection with a
                ' pending local transaction, where the non-transaction overloads would be
                ' rejected.
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(cmSQL)
                        daAdapter.Fill(dsDataSet, "OPERATOR")
                    End Using
                End Using
            Catch eError As Threading.ThreadAbortException
                oTrace.Exception(eError)
                Throw
            Catch eError As Exception
                oTrace.Exception(eError)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & eError.Message, eError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified DataSet with records from the OPERATOR table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">An existing database connection.</param>
    ''' <param name="stTransaction">An active SQL Transaction.</param>
    ''' <param name="aspParams">The parameters to use when filling the DataSet.</param>
    ''' <exception cref="ApplicationException">Rethrown.</exception>
    Friend Shared Overloads Sub Fill(ByVal dsDataSet As DataSet, _
                                     ByVal scConnection As SqlConnection, _
                                     ByVal stTransaction As SqlTransaction, _
                                     ByVal ParamArray aspParams() As SqlParameter)
        ' Transactional version of the ParamArray Fill; the WHERE clause is built the same way.
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aWhereList As New Generic.List(Of String)
                Dim oParam As SqlParameter

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    ' The name without '@' is the column and the full name is the placeholder, so
                    ' '@fldOperatorCode' yields [fldOperatorCode] = @fldOperatorCode.
                    aWhereList.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                Next
                If aWhereList.Count > 0 Then strSQL &= " WHERE " & Join(aWhereList.ToArray, " AND ")

                ' SQL text, transaction and parameters all meet here; a transaction from a
                ' different connection makes the command fail, and that failure reaches the caller
                ' wrapped.
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 5
                    cmSQL.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmSQL)
                        daAdapter.Fill(dsDataSet, "OPERATOR")
                    End Using
                End Using
            Catch eError As Threading.ThreadAbortException
                oTrace.Exception(eError)
                Throw
            Catch eError As Exception
                oTrace.Exception(eError)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & eError.Message, eError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified DataSet with records from the OPERATOR table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">An existing database connection.</param>
    ''' <param name="stTransaction">An active SQL Transaction.</param>
    ''' <param name="aspParams">The parameters to use when filling the DataSet.</param>
    ''' <exception cref="ApplicationException">Rethrown.</exception>
    Friend Shared Overloads Sub FillSort(ByVal dsDataSet As DataSet, _
                                     ByVal strOrderBy As String, _
                                     ByVal scConnection As SqlConnection, _
                                     ByVal stTransaction As SqlTransaction, _
                                     ByVal ParamArray aspParams() As SqlParameter)
        ' Transactional version of the ParamArray FillSort.
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aWhereList As New Generic.List(Of String)
                Dim oParam As SqlParameter

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    aWhereList.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                Next
                If aWhereList.Count > 0 Then strSQL &= " WHERE " & Join(aWhereList.ToArray, " AND ")
                ' The order is the same as in the non-transactional form: the WHERE clause first,
                ' then the sort text, which must not be empty.
                strSQL &= " ORDER BY " & strOrderBy

                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 5
                    ' The same single-collection rule applies: parameter instances bound to
                    ' another command cannot be added here.
                    cmSQL.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmSQL)
                        daAdapter.Fill(dsDataSet, "OPERATOR")
                    End Using
                End Using
            Catch eError As Threading.ThreadAbortException
                oTrace.Exception(eError)
                Throw
            Catch eError As Exception
                oTrace.Exception(eError)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & eError.Message, eError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified DataSet with records from the OPERATOR table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">An existing database connection.</param>
    ''' <param name="stTransaction">An active SQL Transaction.</param>
    ''' <param name="aspParams">The parameters to use when filling the DataSet.</param>
    ''' <exception cref="ApplicationException">Rethrown.</exception>
    Friend Shared Overloads Sub FillLike(ByVal dsDataSet As DataSet, _
                                         ByVal scConnection As SqlConnection, _
                                         ByVal stTransaction As SqlTransaction, _
                                         ByVal ParamArray aspParams() As SqlParameter)
        ' Transactional version of FillLike, choosing LIKE or equality per parameter by the
        ' runtime type of its value.
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aWhereList As New Generic.List(Of String)
                Dim oParam As SqlParameter

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    ' For example, a String "A%" on @fldOperatorName combined with a Boolean on
                    ' @fldOperatorActive yields [fldOperatorName] LIKE @fldOperatorName AND
                    ' [fldOperatorActive] = @fldOperatorActive.
                    If TypeOf oParam.Value Is String Then
                        aWhereList.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
                    Else
                        aWhereList.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                    End If
                Next
                If aWhereList.Count > 0 Then strSQL &= " WHERE " & Join(aWhereList.ToArray, " AND ")

                ' Runs inside the caller's transaction, so LIKE searches also see rows that
                ' transaction has written but not yet committed.
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 5
                    cmSQL.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmSQL)
                        daAdapter.Fill(dsDataSet, "OPERATOR")
                    End Using
                End Using
            Catch eError As Threading.ThreadAbortException
                oTrace.Exception(eError)
                Throw
            Catch eError As Exception
                oTrace.Exception(eError)
                ' The wrapped message names Fill even from FillLike, so callers telling overloads
                ' apart must go by the stack trace or the InnerException.
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & eError.Message, eError)
            End Try
        End Using
    End Sub

#End Region

End Class
