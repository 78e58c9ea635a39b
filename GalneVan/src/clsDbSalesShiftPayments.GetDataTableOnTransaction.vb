' Reads rows of the SalesShiftPayments table through shared helpers that all select the same six
' columns, fill through a SqlDataAdapter on a connection the caller supplies, and return a typed
' data set, a typed table or only the first typed row. Filters come from a fixed lookup on
' fldSalesShiftID and fldPaymentID, from equality clauses named after caller-supplied
' SqlParameters, or from Like variants that compare string values with LIKE; two variants append a
' pattern-checked ORDER BY. Overloads taking a SqlTransaction enlist their command in it, and the
' GetRecord overloads do not. Failures are traced and rethrown wrapped in an ApplicationException,
' except thread aborts, which are rethrown unchanged.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbSalesShiftPayments
    ''' <summary>
    ''' Returns a typed data set holding the row with the given shift ID and payment ID, or an empty
    ''' "SalesShiftPayments" table when none matches. Its command has no transaction, so SqlClient
    ''' rejects it on a connection that has a pending local transaction; the key-based GetDataRow
    ''' overload serves that case.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, _
            ByVal lngfldSalesShiftID As Long, _
            ByVal lngfldPaymentID As Long) As clsDsSalesShiftPayments

        'return value
        Dim dsRecord As clsDsSalesShiftPayments

        ' The trace object's Using block encloses the Try and the Return, so it is disposed on the
        ' success path and on every exception path.
        Using otrace As New modPerformance.TraceObject

            ' Both catches rethrow, so the Return after End Try is reached only once the fill has
            ' succeeded and dsRecord is assigned.
            Try
                Dim strSQL As String
                'build SQL
                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected]" & _
                    " FROM [SalesShiftPayments]" & _
                    " WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

                'create command
                Using scCommand As New SqlCommand(strSQL, scConnection)

                    'set timeout
                    scCommand.CommandTimeout = 60

                    'add parameter
                    scCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                    ' AddWithValue infers BigInt from the Long arguments; no range check is made,
                    ' so any value, 0 included, is sent as given.
                    scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                    'load data set
                    Using sdaAdaptor As New SqlDataAdapter(scCommand)
                        ' A new data set is made on each call, so results from separate calls
                        ' never merge.
                        dsRecord = New clsDsSalesShiftPayments
                        ' Fill opens a closed connection and closes it again afterwards, but
                        ' leaves an already open one open; naming the source table
                        ' "SalesShiftPayments" puts the rows into the data set's table of that
                        ' name rather than a default "Table".
                        sdaAdaptor.Fill(dsRecord, "SalesShiftPayments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                'ignore thread abort exception as it could be a normal flow control
                ' - see (Old)clsUpdateProgress

                'trace
                otrace.Exception(ex)

                'rethrow
                Throw

            Catch ex As Exception
                'trace
                otrace.Exception(ex)

                'throw new exception
                Throw New ApplicationException("clsDbSalesShiftPayments.GetRecord: " & _
                    "Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

            End Try

            'return
            Return dsRecord
        End Using
    End Function
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, _
            ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsSalesShiftPayments

        'return value
        Dim dsRecord As clsDsSalesShiftPayments

        Using otrace As New modPerformance.TraceObject

            ' The leading-@ check below throws inside this Try, so a badly named parameter reaches
            ' the caller as the generic retrieval error, with the name check's message appended
            ' and kept as InnerException.
            Try
                Dim strSQL As String
                ' Holds one condition per parameter, in argument order. Trim("@") strips the sign
                ' from both ends, and the resulting name goes into the SQL text as a bracketed
                ' column, so a name that is not a column of SalesShiftPayments fails on the server
                ' and is wrapped like any other error.
                Dim astrWhere As New List(Of String)
                'build SQL
                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected]" & _
                    " FROM [SalesShiftPayments]"
                'add any where clauses from parameters
                For Each spParam As SqlClient.SqlParameter In aspParams
                    'validate
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                            "Parameter: " & spParam.ParameterName)
                    'add
                    astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                Next
                ' With no parameters astrWhere stays empty and no WHERE is added, so every row is
                ' returned.
                If astrWhere.Count > 0 Then
                    ' Conditions are joined with AND, so all must hold; a parameter whose Value is
                    ' DBNull compares with = NULL, which matches no row under the default
                    ' ANSI_NULLS setting.
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                'create command
                Using scCommand As New SqlCommand(strSQL, scConnection)

                    'set timeout
                    scCommand.CommandTimeout = 60

                    'add parameter
                    scCommand.Parameters.AddRange(aspParams)

                    'load data set
                    Using sdaAdaptor As New SqlDataAdapter(scCommand)
                        ' The caller's parameter objects now sit in this command's collection, and
                        ' a SqlParameter can belong to only one collection, so each call needs
                        ' fresh parameter objects rather than ones already given to another
                        ' command.
                        dsRecord = New clsDsSalesShiftPayments
                        ' No matches still yield a data set with an empty table, never Nothing.
                        sdaAdaptor.Fill(dsRecord, "SalesShiftPayments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                'ignore thread abort exception as it could be a normal flow control
                ' - see (Old)clsUpdateProgress

                'trace
                otrace.Exception(ex)

                'rethrow
                Throw

            Catch ex As Exception
                'trace
                otrace.Exception(ex)

                'throw new exception
                Throw New ApplicationException("clsDbSalesShiftPayments.GetRecord: " & _
                    "Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

            End Try

            'return
            Return dsRecord
        End Using
    End Function
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, _
            ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsSalesShiftPayments

        'return value
        Dim dsRecord As clsDsSalesShiftPayments

        Using otrace As New modPerformance.TraceObject

            ' As in GetRecord, a parameter missing its leading @ throws inside this Try and is
            ' rethrown in wrapped form.
            Try
                Dim strSQL As String
                Dim astrWhere As New List(Of String)
                'build SQL
                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected]" & _
                    " FROM [SalesShiftPayments]"
                'add any where clauses from parameters
                For Each spParam As SqlClient.SqlParameter In aspParams
                    'validate
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                            "Parameter: " & spParam.ParameterName)
                    'add
                    'test if string, use like - this should accomodate most uses - but can be overridden in the GetRecord function
                    If TypeOf spParam.Value Is String Then
                        ' Nothing escapes the value, so any %, _ or [ in it acts as a pattern
                        ' character; a literal underscore, for example, matches any single
                        ' character.
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        ' The choice follows the runtime type of Value, not SqlDbType, so the
                        ' number 5 uses = while the text "5" uses LIKE.
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next
                ' No parameters means no WHERE, and the whole table is returned.
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                'create command
                Using scCommand As New SqlCommand(strSQL, scConnection)

                    'set timeout
                    scCommand.CommandTimeout = 60

                    'add parameter
                    scCommand.Parameters.AddRange(aspParams)

                    'load data set
                    Using sdaAdaptor As New SqlDataAdapter(scCommand)
                        dsRecord = New clsDsSalesShiftPayments
                        ' Rows land in the data set's "SalesShiftPayments" table, and an empty
                        ' result leaves that table empty.
                        sdaAdaptor.Fill(dsRecord, "SalesShiftPayments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                'ignore thread abort exception as it could be a normal flow control
                ' - see (Old)clsUpdateProgress

                'trace
                otrace.Exception(ex)

                'rethrow
                Throw

            Catch ex As Exception
                'trace
                otrace.Exception(ex)

                'throw new exception
                Throw New ApplicationException("clsDbSalesShiftPayments.GetRecord: " & _
                    "Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

            End Try

            'return
            Return dsRecord
        End Using
    End Function
    ''' <summary>
    ''' Returns the first row of the whole table as read inside stTransaction, or Nothing when the
    ''' table is empty. The query has no ORDER BY, so which row comes first is left to SQL Server
    ''' and may change between calls.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction) _
            As clsDbSalesShiftPayments.clsDrSalesShiftPayments

        Using otrace As New modPerformance.TraceObject

            ' Starts as Nothing, so an empty result returns Nothing instead of a row.
            Dim odrRecord As clsDrSalesShiftPayments = Nothing

            Try
                Dim strSQL As String
                'build SQL
                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected]" & _
                    " FROM [SalesShiftPayments]"

                'create command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'set timeout
                    scCommand.CommandTimeout = 60

                    'load data set
                    Using sdaAdaptor As New SqlDataAdapter(scCommand)
                        ' The typed table makes Fill create clsDrSalesShiftPayments rows, which
                        ' the CType below depends on; any other row type would make the cast
                        ' throw, and the error would be wrapped. Every row is loaded even though
                        ' only the first is kept.
                        Using dtRecords As New clsDtSalesShiftPayments
                            ' The command carries stTransaction, so the read sees changes already
                            ' made in that transaction on this connection.
                            sdaAdaptor.Fill(dtRecords)

                            'is there a record?
                            If dtRecords.Rows.Count > 0 Then
                                'get it
                                odrRecord = CType(dtRecords.Rows(0), clsDrSalesShiftPayments)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                'ignore thread abort exception as it could be a normal flow control
                ' - see (Old)clsUpdateProgress

                'trace
                otrace.Exception(ex)

                'rethrow
                Throw

            Catch ex As Exception
                'trace
                otrace.Exception(ex)

                'throw new exception
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataRow: " & _
                    "Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

            End Try

            'return
            Return odrRecord
        End Using
    End Function
    ''' <summary>
    ''' Returns the first row matching equality filters derived from the parameter names, as in the
    ''' parameter-based GetRecord but enlisted in stTransaction. When the filters match several rows
    ''' only Rows(0) is returned, in no defined order; when they match none the result is Nothing.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal ParamArray aspParams As SqlClient.SqlParameter()) _
            As clsDbSalesShiftPayments.clsDrSalesShiftPayments

        Using otrace As New modPerformance.TraceObject

            ' Stays Nothing when no row matches.
            Dim odrRecord As clsDrSalesShiftPayments = Nothing

            Try
                Dim strSQL As String
                ' Each entry becomes "[name] = @name", with the name taken from the parameter
                ' after trimming its @.
                Dim astrWhere As New List(Of String)
                'build SQL
                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected]" & _
                    " FROM [SalesShiftPayments]"
                'add any where clauses from parameters
                For Each spParam As SqlClient.SqlParameter In aspParams
                    'validate
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                            "Parameter: " & spParam.ParameterName)
                    'add
                    astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                Next
                If astrWhere.Count > 0 Then
                    ' Without parameters no WHERE is added, so this behaves like the parameterless
                    ' GetDataRow and returns an arbitrary first row of the whole table.
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                'create command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'set timeout
                    scCommand.CommandTimeout = 60

                    'add parameter
                    scCommand.Parameters.AddRange(aspParams)

                    'load data set
                    Using sdaAdaptor As New SqlDataAdapter(scCommand)
                        ' The cast below relies on the typed table producing
                        ' clsDrSalesShiftPayments rows.
                        Using dtRecords As New clsDtSalesShiftPayments
                            sdaAdaptor.Fill(dtRecords)

                            'is there a record?
                            If dtRecords.Rows.Count > 0 Then
                                'get it
                                odrRecord = CType(dtRecords.Rows(0), clsDrSalesShiftPayments)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                'ignore thread abort exception as it could be a normal flow control
                ' - see (Old)clsUpdateProgress

                'trace
                otrace.Exception(ex)

                'rethrow
                Throw

            Catch ex As Exception
                'trace
                otrace.Exception(ex)

                'throw new exception
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataRow: " & _
                    "Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

            End Try

            'return
            Return odrRecord
        End Using
    End Function
    ''' <summary>
    ''' Returns the first row matched by the LIKE-based filter used by GetRecordLike, read inside
    ''' stTransaction. A pattern such as "A%" may match many rows, and only the first, in no defined
    ''' order, is returned; the result is Nothing when none match.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal ParamArray aspParams As SqlClient.SqlParameter()) _
            As clsDbSalesShiftPayments.clsDrSalesShiftPayments

        Using otrace As New modPerformance.TraceObject

            Dim odrRecord As clsDrSalesShiftPayments = Nothing

            Try
                Dim strSQL As String
                Dim astrWhere As New List(Of String)
                'build SQL
                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected]" & _
                    " FROM [SalesShiftPayments]"
                'add any where clauses from parameters
                For Each spParam As SqlClient.SqlParameter In aspParams
                    'validate
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                            "Parameter: " & spParam.ParameterName)
                    'add
                    'test if string, use like - this should accomodate most uses - but can be overridden in the GetDataRow function
                    If TypeOf spParam.Value Is String Then
                        ' String values use LIKE and their wildcards are not escaped, so a % in
                        ' the value widens the match.
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Non-string values, DBNull included, use plain equality.
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    ' All conditions are joined with AND; with no parameters the table is left
                    ' unfiltered.
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                'create command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'set timeout
                    scCommand.CommandTimeout = 60

                    'add parameter
                    scCommand.Parameters.AddRange(aspParams)

                    'load data set
                    Using sdaAdaptor As New SqlDataAdapter(scCommand)
                        Using dtRecords As New clsDtSalesShiftPayments
                            ' Fill loads every matching row before the first one is picked out.
                            sdaAdaptor.Fill(dtRecords)

                            'is there a record?
                            If dtRecords.Rows.Count > 0 Then
                                'get it
                                odrRecord = CType(dtRecords.Rows(0), clsDrSalesShiftPayments)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                'ignore thread abort exception as it could be a normal flow control
                ' - see (Old)clsUpdateProgress

                'trace
                otrace.Exception(ex)

                'rethrow
                Throw

            Catch ex As Exception
                'trace
                otrace.Exception(ex)

                'throw new exception
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataRow: " & _
                    "Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

            End Try

            'return
            Return odrRecord
        End Using
    End Function
    ''' <summary>
    ''' Looks up the row with both the given shift ID and payment ID inside stTransaction. For
    ''' example (7, 2) returns the row whose fldSalesShiftID is 7 and fldPaymentID is 2, or Nothing
    ''' when there is none; if several rows shared that pair, only the first one read would be
    ''' returned.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal lngfldSalesShiftID As Long, _
            ByVal lngfldPaymentID As Long) _
            As clsDbSalesShiftPayments.clsDrSalesShiftPayments

        Using otrace As New modPerformance.TraceObject

            ' Remains Nothing when the lookup finds no row.
            Dim odrRecord As clsDrSalesShiftPayments = Nothing

            Try
                Dim strSQL As String
                'build SQL
                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected]" & _
                    " FROM [SalesShiftPayments]" & _
                    " WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

                'create command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'set timeout
                    scCommand.CommandTimeout = 60

                    'add parameter
                    scCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                    ' Both values are sent as BigInt parameters inferred from Long and are never
                    ' spliced into the SQL text.
                    scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                    'load data set
                    Using sdaAdaptor As New SqlDataAdapter(scCommand)
                        Using dtRecords As New clsDtSalesShiftPayments
                            ' The typed table gives rows of type clsDrSalesShiftPayments, which
                            ' the cast below requires.
                            sdaAdaptor.Fill(dtRecords)

                            'is there a record?
                            If dtRecords.Rows.Count > 0 Then
                                'get it
                                odrRecord = CType(dtRecords.Rows(0), clsDrSalesShiftPayments)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                'ignore thread abort exception as it could be a normal flow control
                ' - see (Old)clsUpdateProgress

                'trace
                otrace.Exception(ex)

                'rethrow
                Throw

            Catch ex As Exception
                'trace
                otrace.Exception(ex)

                'throw new exception
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataRow: " & _
                    "Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

            End Try

            'return
            Return odrRecord
        End Using
    End Function
    ''' <summary>
    ''' Returns every row of the table, read inside stTransaction, as a new typed table; when there
    ''' are no rows the result is an empty table, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction) _
            As clsDbSalesShiftPayments.clsDtSalesShiftPayments

        'return value
        Dim dtRecords As clsDtSalesShiftPayments

        Using otrace As New modPerformance.TraceObject

            ' Any failure here, including a timeout after the 60-second CommandTimeout, is traced
            ' and rethrown as an ApplicationException wrapping the original.
            Try
                Dim strSQL As String
                'build SQL
                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected]" & _
                    " FROM [SalesShiftPayments]"

                'create command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'set timeout
                    scCommand.CommandTimeout = 60

                    'load data set
                    Using sdaAdaptor As New SqlDataAdapter(scCommand)
                        dtRecords = New clsDtSalesShiftPayments
                        ' Fill adds the rows to the new table and returns how many it added; that
                        ' count is not used.
                        sdaAdaptor.Fill(dtRecords)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                'ignore thread abort exception as it could be a normal flow control
                ' - see (Old)clsUpdateProgress

                'trace
                otrace.Exception(ex)

                'rethrow
                Throw

            Catch ex As Exception
                'trace
                otrace.Exception(ex)

                'throw new exception
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: " & _
                    "Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

            End Try

            'return
            Return dtRecords
        End Using
    End Function
    ''' <summary>
    ''' Returns the whole table sorted by strOrderBy. Column names cannot be passed as
    ''' SqlParameters, so the sort text is embedded in the SQL after being checked against a
    ''' pattern.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction) _
            As clsDbSalesShiftPayments.clsDtSalesShiftPayments

        'return value
        Dim dtRecords As clsDtSalesShiftPayments

        Using otrace As New modPerformance.TraceObject

            Try
                ' The pattern accepts a comma-separated list of names made of word characters,
                ' dots and square brackets, each optionally followed by ASC or DESC in any case,
                ' with spaces around them. "fldPaymentID DESC, [fldSalesShiftID]" passes, while an
                ' empty string, "LEN(fldPaymentID)" or "fldPaymentID DESC NULLS" fails. A Nothing
                ' argument makes Regex.IsMatch throw ArgumentNullException. The Catch below wraps
                ' each such error, and names that pass but are not columns fail on the server.
                Dim strSQL As String
                'validate sort
                If Not Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then _
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                'build SQL
                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected]" & _
                    " FROM [SalesShiftPayments] ORDER BY " & strOrderBy

                'create command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'set timeout
                    scCommand.CommandTimeout = 60

                    'load data set
                    Using sdaAdaptor As New SqlDataAdapter(scCommand)
                        dtRecords = New clsDtSalesShiftPayments
                        ' Rows arrive in the order given by ORDER BY.
                        sdaAdaptor.Fill(dtRecords)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                'ignore thread abort exception as it could be a normal flow control
                ' - see (Old)clsUpdateProgress

                'trace
                otrace.Exception(ex)

                'rethrow
                Throw

            Catch ex As Exception
                'trace
                otrace.Exception(ex)

                'throw new exception
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: " & _
                    "Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

            End Try

            'return
            Return dtRecords
        End Using
    End Function
    ''' <summary>
    ''' Returns every row matching equality filters built from the parameter names, as in the
    ''' parameter-based GetRecord, but inside stTransaction and as a typed table; with no parameters
    ''' the whole table is returned.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal ParamArray aspParams As SqlClient.SqlParameter()) _
            As clsDbSalesShiftPayments.clsDtSalesShiftPayments

        'return value
        Dim dtRecords As clsDtSalesShiftPayments

        Using otrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String
                ' Entries take the form "[name] = @name"; a parameter named without @ stops the
                ' call before any SQL runs.
                Dim astrWhere As New List(Of String)
                'build SQL
                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected]" & _
                    " FROM [SalesShiftPayments]"
                'add any where clauses from parameters
                For Each spParam As SqlClient.SqlParameter In aspParams
                    'validate
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                            "Parameter: " & spParam.ParameterName)
                    'add
                    astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                Next
                If astrWhere.Count > 0 Then
                    ' Conditions combine with AND; a DBNull value compared with = NULL matches
                    ' nothing under the default ANSI_NULLS setting.
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                'create command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'set timeout
                    scCommand.CommandTimeout = 60

                    'add parameter
                    scCommand.Parameters.AddRange(aspParams)

                    'load data set
                    Using sdaAdaptor As New SqlDataAdapter(scCommand)
                        dtRecords = New clsDtSalesShiftPayments
                        ' An empty result gives an empty table rather than Nothing.
                        sdaAdaptor.Fill(dtRecords)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                'ignore thread abort exception as it could be a normal flow control
                ' - see (Old)clsUpdateProgress

                'trace
                otrace.Exception(ex)

                'rethrow
                Throw

            Catch ex As Exception
                'trace
                otrace.Exception(ex)

                'throw new exception
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: " & _
                    "Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

            End Try

            'return
            Return dtRecords
        End Using
    End Function
    ''' <summary>
    ''' Combines the parameter-based equality filter with the checked ORDER BY, inside
    ''' stTransaction.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal ParamArray aspParams As SqlClient.SqlParameter()) _
            As clsDbSalesShiftPayments.clsDtSalesShiftPayments

        'return value
        Dim dtRecords As clsDtSalesShiftPayments

        Using otrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String
                ' The WHERE clause is built first and the sort is checked afterwards, so a bad
                ' parameter name is reported ahead of a bad sort string.
                Dim astrWhere As New List(Of String)
                'build SQL
                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected]" & _
                    " FROM [SalesShiftPayments]"
                'add any where clauses from parameters
                For Each spParam As SqlClient.SqlParameter In aspParams
                    'validate
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                            "Parameter: " & spParam.ParameterName)
                    'add
                    astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                Next
                If astrWhere.Count > 0 Then
                    ' ORDER BY has to follow WHERE in the statement, so the sort is appended only
                    ' after the filter.
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                'validate sort
                If Not Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then _
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)

                'apply sort
                strSQL &= " ORDER BY " & strOrderBy

                'create command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'set timeout
                    scCommand.CommandTimeout = 60

                    'add parameter
                    scCommand.Parameters.AddRange(aspParams)

                    'load data set
                    Using sdaAdaptor As New SqlDataAdapter(scCommand)
                        dtRecords = New clsDtSalesShiftPayments
                        ' Rows are loaded into a new table in the sorted order.
                        sdaAdaptor.Fill(dtRecords)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                'ignore thread abort exception as it could be a normal flow control
                ' - see (Old)clsUpdateProgress

                'trace
                otrace.Exception(ex)

                'rethrow
                Throw

            Catch ex As Exception
                'trace
                otrace.Exception(ex)

                'throw new exception
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: " & _
                    "Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

            End Try

            'return
            Return dtRecords
        End Using
    End Function
    ''' <summary>
    ''' Returns a typed table filtered like GetRecordLike, inside stTransaction: String values are
    ''' compared with LIKE and everything else with =. For example a String value of "A%" matches
    ''' every value on that column that starts with A, while a Long parameter must match exactly.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal ParamArray aspParams As SqlClient.SqlParameter()) _
            As clsDbSalesShiftPayments.clsDtSalesShiftPayments

        'return value
        Dim dtRecords As clsDtSalesShiftPayments

        Using otrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String
                Dim astrWhere As New List(Of String)
                'build SQL
                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected]" & _
                    " FROM [SalesShiftPayments]"
                'add any where clauses from parameters
                For Each spParam As SqlClient.SqlParameter In aspParams
                    'validate
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                            "Parameter: " & spParam.ParameterName)
                    'add
                    'test if string, use like - this should accomodate most uses - but can be overridden in the GetDataTable function
                    If TypeOf spParam.Value Is String Then
                        ' Wildcards inside the value are not escaped.
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Non-string values, DBNull included, use =.
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    ' With no parameters the WHERE is left off and the whole table is returned.
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                'create command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'set timeout
                    scCommand.CommandTimeout = 60

                    'add parameter
                    scCommand.Parameters.AddRange(aspParams)

                    'load data set
                    Using sdaAdaptor As New SqlDataAdapter(scCommand)
                        dtRecords = New clsDtSalesShiftPayments
                        ' The table is new on each call and holds every matching row; zero matches
                        ' give an empty table.
                        sdaAdaptor.Fill(dtRecords)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                'ignore thread abort exception as it could be a normal flow control
                ' - see (Old)clsUpdateProgress

                'trace
                otrace.Exception(ex)

                'rethrow
                Throw

            Catch ex As Exception
                'trace
                otrace.Exception(ex)

                'throw new exception
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: " & _
                    "Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

            End Try

            'return
            Return dtRecords
        End Using
    End Function
End Class
