' Loads rows of the Operator table from SQL Server into the typed containers clsDtOperator and
' clsDsOperator. Every method takes the same path: it builds a SELECT of the same eleven columns,
' may add a WHERE clause from an Int16 operator code or from caller-supplied SqlParameters, may
' add an ORDER BY from caller text, then opens a fresh connection from g_strConnectionString,
' fills the container and returns it. The parameter-array methods turn each parameter name, minus
' its leading '@', into a bracketed column name, so callers must name parameters after columns.
' Calls keep no state between them apart from the global connection string, and they need no
' particular order. Failures are reported through a TraceObject and resurface as
' ApplicationException, except thread aborts, which pass through unwrapped.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOperator

#Region " Get"
    ''' <summary>
    ''' Returns a collection of records in table "Operator".  Multiple parameters will be ANDed.  LIKE clauses will be used for string parameters.
    ''' </summary>
    ''' <param name="strOrderBy">List of columns to sort by</param>
    ''' <returns>DataTable</returns>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtOperator
        ' The TraceObject is disposed however the method exits, whether by the Return nested
        ' inside the Using blocks or by a throw. The Catch blocks hand it any exception before it
        ' leaves.
        Using clsTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                ' Holds one predicate per parameter, to be joined with AND; it stays empty when
                ' the caller passes no parameters.
                Dim colWhere As New Generic.List(Of String)
                ' The columns are listed one by one, so the filled table gets exactly these eleven
                ' columns in this order.
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"
                For Each spParam As SqlParameter In aspParams
                    ' A name without '@' throws here before any connection opens. Because this is
                    ' inside the Try, the general Catch wraps it again, so the caller sees an
                    ' ApplicationException whose InnerException carries this message.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' String values use LIKE so that % and _ in the value act as wildcards. For
                    ' example, "@fldOperatorName" with value "Sm%" gives "[fldOperatorName] LIKE
                    ' @fldOperatorName", which matches names starting with Sm. Values of any other
                    ' type, DBNull included, get "=", and a comparison with NULL matches no rows
                    ' under SQL Server's default ANSI_NULLS setting.
                    If TypeOf spParam.Value Is String Then
                        ' Trim removes '@' from both ends of the name, so "@fldOperatorActive"
                        ' becomes "[fldOperatorActive]". The text after '@' must be an exact
                        ' column name, or the server rejects the query.
                        colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' With no parameters the WHERE clause is skipped and the whole table is read. In
                ' the next step, a Nothing or empty strOrderBy becomes ORDER BY (SELECT NULL),
                ' which is valid T-SQL and imposes no particular row order.
                If colWhere.Count > 0 Then strSQL &= " WHERE " & Join(colWhere.ToArray, " AND ")
                ' strOrderBy is appended verbatim, so it must be a column list such as
                ' "[fldOperatorName]".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' A new connection is opened for each call. The nested Using blocks dispose the
                ' adapter, command and connection on every exit path, including the Return inside
                ' them.
                Using cnSQL As New SqlConnection(g_strConnectionString)
                    cnSQL.Open()
                    Using cmSQL As New SqlCommand(strSQL, cnSQL)
                        ' Queries running longer than 60 seconds fail with a SqlException, which
                        ' the general Catch wraps.
                        cmSQL.CommandTimeout = 60
                        ' The WHERE text was built from this same array, so each placeholder has
                        ' exactly one matching parameter.
                        cmSQL.Parameters.AddRange(aspParams)
                        Using adtSQL As New SqlDataAdapter(cmSQL)
                            Dim dtData As New clsDtOperator
                            ' Fill finds the connection already open and leaves it open for the
                            ' Using blocks to close. A query that matches nothing still returns an
                            ' empty table, never Nothing.
                            adtSQL.Fill(dtData)
                            Return dtData
                        End Using
                    End Using
                    cnSQL.Close()
                End Using
            Catch odError As System.Threading.ThreadAbortException
                ' ThreadAbortException is caught on its own so that it is traced and rethrown
                ' unchanged instead of being wrapped by the general handler below.
                clsTrace.Exception(odError)
                Throw
            Catch odError As Exception
                clsTrace.Exception(odError)
                ' Every other failure is traced and rewrapped with the original kept as
                ' InnerException. This covers SQL errors, timeouts and the missing-'@' check, so
                ' callers receive an ApplicationException in each of these cases.
                Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & odError.Message, odError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a collection of records in table "Operator".
    ''' </summary>
    ''' <returns>Data Table</returns>
    Friend Shared Function GetDataTable(ByVal shtfldOperatorCode As Int16) As clsDtOperator
        Using clsTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                ' The filter is fixed to a single operator code, with no sort; a code with no
                ' match gives an empty table.
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] " & _
                    "WHERE [fldOperatorCode] = @fldOperatorCode"
                Using cnSQL As New SqlConnection(g_strConnectionString)
                    cnSQL.Open()
                    Using cmSQL As New SqlCommand(strSQL, cnSQL)
                        cmSQL.CommandTimeout = 60
                        ' AddWithValue takes the SQL type from the Int16 argument (smallint). The
                        ' name must match the @fldOperatorCode placeholder in the text exactly.
                        cmSQL.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        Using adtSQL As New SqlDataAdapter(cmSQL)
                            Dim dtData As New clsDtOperator
                            adtSQL.Fill(dtData)
                            Return dtData
                        End Using
                    End Using
                    cnSQL.Close()
                End Using
            Catch odError As System.Threading.ThreadAbortException
                clsTrace.Exception(odError)
                Throw
            Catch odError As Exception
                clsTrace.Exception(odError)
                Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & odError.Message, odError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a collection of records in table "Operator".
    ''' </summary>
    ''' <param name="strOrderBy">List of columns to sort by</param>
    ''' <returns>DataTable</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal shtfldOperatorCode As Int16) As clsDtOperator
        Using clsTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                ' Same single-code filter as GetDataTable, followed by the caller's sort.
                ' strOrderBy has the same rule as in GetDataTableLikeSort.
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] " & _
                    "WHERE [fldOperatorCode] = @fldOperatorCode " & _
                    "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cnSQL As New SqlConnection(g_strConnectionString)
                    cnSQL.Open()
                    Using cmSQL As New SqlCommand(strSQL, cnSQL)
                        cmSQL.CommandTimeout = 60
                        cmSQL.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        Using adtSQL As New SqlDataAdapter(cmSQL)
                            Dim dtData As New clsDtOperator
                            ' The rows go straight into the typed table rather than into a data
                            ' set, just as in GetDataTable.
                            adtSQL.Fill(dtData)
                            Return dtData
                        End Using
                    End Using
                    cnSQL.Close()
                End Using
            Catch odError As System.Threading.ThreadAbortException
                clsTrace.Exception(odError)
                Throw
            Catch odError As Exception
                clsTrace.Exception(odError)
                Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & odError.Message, odError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a collection of records in table "Operator".
    ''' </summary>
    ''' <returns>Data Set</returns>
    Friend Shared Function GetDataSet() As clsDsOperator
        Using clsTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                ' There is neither a WHERE nor an ORDER BY here, so every row of the table comes
                ' back in whatever order the server produces.
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"
                Using cnSQL As New SqlConnection(g_strConnectionString)
                    cnSQL.Open()
                    Using cmSQL As New SqlCommand(strSQL, cnSQL)
                        cmSQL.CommandTimeout = 60
                        Using adtSQL As New SqlDataAdapter(cmSQL)
                            Dim dsData As New clsDsOperator
                            ' Fill with a table name maps the result into the set's "Operator"
                            ' table, creating that table if the set does not already have one;
                            ' callers read the rows through that name.
                            adtSQL.Fill(dsData, "Operator")
                            Return dsData
                        End Using
                    End Using
                    cnSQL.Close()
                End Using
            Catch odError As System.Threading.ThreadAbortException
                clsTrace.Exception(odError)
                Throw
            Catch odError As Exception
                clsTrace.Exception(odError)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & odError.Message, odError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a collection of records in table "Operator".
    ''' </summary>
    ''' <param name="strOrderBy">List of columns to sort by</param>
    ''' <returns>DataSet</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsOperator
        Using clsTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                ' Whole table, sorted by strOrderBy, which must be a column list.
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] " & _
                    "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cnSQL As New SqlConnection(g_strConnectionString)
                    cnSQL.Open()
                    Using cmSQL As New SqlCommand(strSQL, cnSQL)
                        cmSQL.CommandTimeout = 60
                        Using adtSQL As New SqlDataAdapter(cmSQL)
                            Dim dsData As New clsDsOperator
                            ' Same fill as GetDataSet(), so an empty table still yields a set
                            ' whose "Operator" table has no rows.
                            adtSQL.Fill(dsData, "Operator")
                            Return dsData
                        End Using
                    End Using
                    cnSQL.Close()
                End Using
            Catch odError As System.Threading.ThreadAbortException
                clsTrace.Exception(odError)
                Throw
            Catch odError As Exception
                clsTrace.Exception(odError)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & odError.Message, odError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a collection of records in table "Operator".  Multiple parameters will be ANDed.
    ''' </summary>
    ''' <returns>DataSet</returns>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsOperator
        Using clsTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim colWhere As New Generic.List(Of String)
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"
                ' Unlike GetDataSetLike, every parameter here is compared with "=", string values
                ' included. For example, "Sm%" matches only a stored value that is literally Sm%.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The same name-to-column rule applies: "@fldOperatorMaster" becomes
                    ' "[fldOperatorMaster] = @fldOperatorMaster".
                    colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters there is no WHERE clause, so this overload then returns the
                ' same rows as GetDataSet().
                If colWhere.Count > 0 Then strSQL &= " WHERE " & Join(colWhere.ToArray, " AND ")
                Using cnSQL As New SqlConnection(g_strConnectionString)
                    cnSQL.Open()
                    Using cmSQL As New SqlCommand(strSQL, cnSQL)
                        cmSQL.CommandTimeout = 60
                        ' The parameters are attached only after the text is final; their names
                        ' still carry the '@' checked above, so they bind to the matching
                        ' placeholders.
                        cmSQL.Parameters.AddRange(aspParams)
                        Using adtSQL As New SqlDataAdapter(cmSQL)
                            Dim dsData As New clsDsOperator
                            adtSQL.Fill(dsData, "Operator")
                            Return dsData
                        End Using
                    End Using
                    cnSQL.Close()
                End Using
            Catch odError As System.Threading.ThreadAbortException
                clsTrace.Exception(odError)
                Throw
            Catch odError As Exception
                clsTrace.Exception(odError)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & odError.Message, odError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a collection of records in table "Operator".  Multiple parameters will be ANDed.
    ''' </summary>
    ''' <param name="strOrderBy">List of columns to sort by</param>
    ''' <returns>DataSet</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsOperator
        Using clsTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim colWhere As New Generic.List(Of String)
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"
                ' Every parameter uses equality, as in GetDataSet(aspParams); the only difference
                ' is the ORDER BY added after the WHERE clause.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' For example, @fldOperatorActive and @fldOperatorMaster give "WHERE
                ' [fldOperatorActive] = @fldOperatorActive AND [fldOperatorMaster] =
                ' @fldOperatorMaster".
                If colWhere.Count > 0 Then strSQL &= " WHERE " & Join(colWhere.ToArray, " AND ")
                ' strOrderBy goes in after the WHERE clause and must be a column list.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cnSQL As New SqlConnection(g_strConnectionString)
                    cnSQL.Open()
                    Using cmSQL As New SqlCommand(strSQL, cnSQL)
                        cmSQL.CommandTimeout = 60
                        cmSQL.Parameters.AddRange(aspParams)
                        Using adtSQL As New SqlDataAdapter(cmSQL)
                            Dim dsData As New clsDsOperator
                            adtSQL.Fill(dsData, "Operator")
                            Return dsData
                        End Using
                    End Using
                    cnSQL.Close()
                End Using
            Catch odError As System.Threading.ThreadAbortException
                clsTrace.Exception(odError)
                Throw
            Catch odError As Exception
                clsTrace.Exception(odError)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & odError.Message, odError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a collection of records in table "Operator".  Multiple parameters will be ANDed.  LIKE clauses will be used for string parameters.
    ''' </summary>
    ''' <returns>DataSet</returns>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsOperator
        Using clsTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim colWhere As New Generic.List(Of String)
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"
                ' Same loop as GetDataTableLikeSort, but without a sort, and the rows go into a
                ' data set.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' DbType or SqlDbType, so a string value still gets LIKE whatever type the
                    ' parameter was declared with.
                    If TypeOf spParam.Value Is String Then
                        colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If colWhere.Count > 0 Then strSQL &= " WHERE " & Join(colWhere.ToArray, " AND ")
                Using cnSQL As New SqlConnection(g_strConnectionString)
                    cnSQL.Open()
                    Using cmSQL As New SqlCommand(strSQL, cnSQL)
                        cmSQL.CommandTimeout = 60
                        cmSQL.Parameters.AddRange(aspParams)
                        Using adtSQL As New SqlDataAdapter(cmSQL)
                            Dim dsData As New clsDsOperator
                            adtSQL.Fill(dsData, "Operator")
                            Return dsData
                        End Using
                    End Using
                    cnSQL.Close()
                End Using
            Catch odError As System.Threading.ThreadAbortException
                clsTrace.Exception(odError)
                Throw
            Catch odError As Exception
                clsTrace.Exception(odError)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & odError.Message, odError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a collection of records in table "Operator". Multiple parameters will be ANDed. LIKE clauses will be used for string parameters.
    ''' </summary>
    ''' <param name="strOrderBy">List of columns to sort by</param>
    ''' <returns>DataSet</returns>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsOperator
        Using clsTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim colWhere As New Generic.List(Of String)
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Same LIKE-or-equals rule as GetDataSetLike. Parameter order sets the order
                    ' of predicates in the WHERE text, but not which rows match.
                    If TypeOf spParam.Value Is String Then
                        colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' For example, "@fldOperatorName" = "A%" and "@fldOperatorActive" = True, with
                ' strOrderBy "[fldOperatorName]", yield WHERE [fldOperatorName] LIKE
                ' @fldOperatorName AND [fldOperatorActive] = @fldOperatorActive ORDER BY
                ' [fldOperatorName].
                If colWhere.Count > 0 Then strSQL &= " WHERE " & Join(colWhere.ToArray, " AND ")
                ' The sort is appended after any WHERE clause.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cnSQL As New SqlConnection(g_strConnectionString)
                    cnSQL.Open()
                    Using cmSQL As New SqlCommand(strSQL, cnSQL)
                        cmSQL.CommandTimeout = 60
                        cmSQL.Parameters.AddRange(aspParams)
                        Using adtSQL As New SqlDataAdapter(cmSQL)
                            Dim dsData As New clsDsOperator
                            adtSQL.Fill(dsData, "Operator")
                            Return dsData
                        End Using
                    End Using
                    cnSQL.Close()
                End Using
            Catch odError As System.Threading.ThreadAbortException
                clsTrace.Exception(odError)
                Throw
            Catch odError As Exception
                clsTrace.Exception(odError)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & odError.Message, odError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a collection of records in table "Operator".
    ''' </summary>
    ''' <returns>Data Set</returns>
    Friend Shared Function GetDataSet(ByVal shtfldOperatorCode As Int16) As clsDsOperator
        Using clsTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                ' Same filter as GetDataTable(shtfldOperatorCode), but the rows land in the data
                ' set's "Operator" table.
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] " & _
                    "WHERE [fldOperatorCode] = @fldOperatorCode"
                Using cnSQL As New SqlConnection(g_strConnectionString)
                    cnSQL.Open()
                    Using cmSQL As New SqlCommand(strSQL, cnSQL)
                        cmSQL.CommandTimeout = 60
                        cmSQL.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        Using adtSQL As New SqlDataAdapter(cmSQL)
                            Dim dsData As New clsDsOperator
                            adtSQL.Fill(dsData, "Operator")
                            Return dsData
                        End Using
                    End Using
                    cnSQL.Close()
                End Using
            Catch odError As System.Threading.ThreadAbortException
                clsTrace.Exception(odError)
                Throw
            Catch odError As Exception
                clsTrace.Exception(odError)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & odError.Message, odError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a collection of records in table "Operator".
    ''' </summary>
    ''' <param name="strOrderBy">List of columns to sort by</param>
    ''' <returns>DataSet</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal shtfldOperatorCode As Int16) As clsDsOperator
        Using clsTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                ' Same text as GetDataTableSort, including the (SELECT NULL) fallback for an empty
                ' strOrderBy; the result goes into a data set instead.
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] " & _
                    "WHERE [fldOperatorCode] = @fldOperatorCode " & _
                    "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cnSQL As New SqlConnection(g_strConnectionString)
                    cnSQL.Open()
                    Using cmSQL As New SqlCommand(strSQL, cnSQL)
                        cmSQL.CommandTimeout = 60
                        cmSQL.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        Using adtSQL As New SqlDataAdapter(cmSQL)
                            Dim dsData As New clsDsOperator
                            adtSQL.Fill(dsData, "Operator")
                            Return dsData
                        End Using
                    End Using
                    cnSQL.Close()
                End Using
            Catch odError As System.Threading.ThreadAbortException
                clsTrace.Exception(odError)
                Throw
            Catch odError As Exception
                clsTrace.Exception(odError)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & odError.Message, odError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a record in table "Operator" based on primary key
    ''' </summary>
    ''' <returns>Data Set</returns>
    Friend Shared Function GetRecord(ByVal shtfldOperatorCode As Int16) As clsDsOperator
        Using clsTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                ' The text matches GetDataSet(shtfldOperatorCode) exactly. Nothing here limits the
                ' result to one row, so the set holds every row whose code matches, or none.
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] " & _
                    "WHERE [fldOperatorCode] = @fldOperatorCode"
                Using cnSQL As New SqlConnection(g_strConnectionString)
                    cnSQL.Open()
                    Using cmSQL As New SqlCommand(strSQL, cnSQL)
                        cmSQL.CommandTimeout = 60
                        cmSQL.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        Using adtSQL As New SqlDataAdapter(cmSQL)
                            Dim dsData As New clsDsOperator
                            adtSQL.Fill(dsData, "Operator")
                            Return dsData
                        End Using
                    End Using
                    cnSQL.Close()
                End Using
            Catch odError As System.Threading.ThreadAbortException
                clsTrace.Exception(odError)
                Throw
            Catch odError As Exception
                clsTrace.Exception(odError)
                ' The message prefix names GetRecord, which lets traces tell it apart from
                ' GetDataSet even though both run the same query.
                Throw New ApplicationException("clsDbOperator.GetRecord: Error retrieving data from table ""Operator"": " & odError.Message, odError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a record in table "Operator".  Multiple parameters will be ANDed.
    ''' </summary>
    ''' <returns>DataSet</returns>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsOperator
        Using clsTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim colWhere As New Generic.List(Of String)
                ' Filtering uses equality only, exactly as in GetDataSet(aspParams).
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Called with no parameters, the WHERE clause is left out and every row of the
                ' table is read.
                If colWhere.Count > 0 Then strSQL &= " WHERE " & Join(colWhere.ToArray, " AND ")
                Using cnSQL As New SqlConnection(g_strConnectionString)
                    cnSQL.Open()
                    Using cmSQL As New SqlCommand(strSQL, cnSQL)
                        cmSQL.CommandTimeout = 60
                        cmSQL.Parameters.AddRange(aspParams)
                        Using adtSQL As New SqlDataAdapter(cmSQL)
                            Dim dsData As New clsDsOperator
                            ' When nothing matches, the set's "Operator" table is simply left
                            ' empty, and the set is still returned.
                            adtSQL.Fill(dsData, "Operator")
                            Return dsData
                        End Using
                    End Using
                    cnSQL.Close()
                End Using
            Catch odError As System.Threading.ThreadAbortException
                clsTrace.Exception(odError)
                Throw
            Catch odError As Exception
                clsTrace.Exception(odError)
                Throw New ApplicationException("clsDbOperator.GetRecord: Error retrieving data from table ""Operator"": " & odError.Message, odError)
            End Try
        End Using
    End Function

#End Region

End Class
