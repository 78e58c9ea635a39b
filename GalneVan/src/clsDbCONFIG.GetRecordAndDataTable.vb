' Reads the CONFIG table (fldConfigKey, fldConfigValue, ConfigDescription) through ADO.NET and
' hands the rows back in three shapes: a typed DataSet (GetRecord*), a single typed row
' (GetDataRow*) or a typed table (GetDataTable*). Each method builds a SELECT, runs it through a
' SqlDataAdapter with a 5-second timeout on the caller's connection, and optionally on the
' caller's transaction. The WHERE clause is either a fixed match on fldConfigKey or is generated
' from SqlParameter names, using equality or, in the Like variants, LIKE for string values. The
' Sort variants append caller-supplied ORDER BY text. No state is shared between calls; every
' method wraps its work in a TraceObject and reports failures the same way.
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Runtime.CompilerServices

Partial Public NotInheritable Class clsDbCONFIG

#Region " Strongly-Typed Data Access Methods - generated from table: CONFIG - do not change manually "

#Region " Data Access Methods - generated from table: CONFIG "

    ''' <summary>
    ''' Looks up rows whose fldConfigKey equals the given key and returns them in a new clsDsCONFIG,
    ''' filled into the table named CONFIG. No transaction is attached, so this overload suits only
    ''' connections with no pending local transaction; SqlClient rejects such a command otherwise.
    ''' </summary>
    Friend Shared Overloads Function GetRecord(ByVal scConnection As SqlConnection, _
        ByVal strfldConfigKey As String) As clsDsCONFIG
        ' The TraceObject lives for the whole call, so the Catch blocks below can report through
        ' it before the exception leaves the method.
        Using objTrace As New TraceObject

            Dim dsCONFIG As clsDsCONFIG

            Try
                ' The key is bound as @fldConfigKey rather than concatenated, so any characters in
                ' the key are matched literally.
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' CommandTimeout is in seconds. A query that runs longer than 5 seconds raises
                    ' a SqlException, which the general Catch below wraps.
                    scCommand.CommandTimeout = 5
                    ' AddWithValue infers the SQL type from the .NET String. If strfldConfigKey is
                    ' Nothing, the parameter has no value and the server reports it as not
                    ' supplied when the command runs.
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dsCONFIG = New clsDsCONFIG
                        ' Fill opens a closed connection and closes it again afterwards, and
                        ' leaves an already open connection open. When no key matches, the dataset
                        ' is returned with an empty CONFIG table rather than Nothing.
                        sdaAdapter.Fill(dsCONFIG, "CONFIG")
                    End Using
                End Using
            Catch ex As ThreadAbortException
                ' ThreadAbortException is caught ahead of the general clause so it is traced and
                ' rethrown unchanged rather than wrapped. Moving this Catch below the Exception
                ' Catch would make it unreachable.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ' Every other failure, including the parameter-name checks thrown inside this Try,
                ' is traced and rewrapped. Callers therefore see an ApplicationException whose
                ' message carries the original text and whose InnerException is the original
                ' exception.
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            ' dsCONFIG is only reached when Fill succeeded; every failure path leaves the method
            ' by Throw.
            Return dsCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Builds the WHERE clause from the supplied parameters, one equality test per parameter,
    ''' combined with AND. The parameter name minus its leading '@' must be a column of CONFIG.
    ''' </summary>
    Friend Shared Overloads Function GetRecord(ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDsCONFIG
        Using objTrace As New TraceObject

            Dim dsCONFIG As clsDsCONFIG

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                ' Collects one condition per parameter so they can be joined in a single pass
                ' after the loop.
                Dim sliWhere As New List(Of String)

                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
                ' Passing Nothing explicitly instead of an array makes this loop fail, and the
                ' failure surfaces as the wrapped ApplicationException.
                For Each spParam In aspParams
                    ' The name is used both as the column name and as the placeholder in the SQL,
                    ' so the '@' is required to produce a valid placeholder.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name. For example, "@fldConfigValue"
                    ' yields "[fldConfigValue] = @fldConfigValue".
                    sliWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters the WHERE is omitted and every row of CONFIG is returned.
                ' With two, e.g. @fldConfigKey and @fldConfigValue, the clause becomes
                ' "[fldConfigKey] = @fldConfigKey AND [fldConfigValue] = @fldConfigValue".
                If sliWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(sliWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' The same SqlParameter objects become the command's parameters. A
                    ' SqlParameter can belong to only one SqlParameterCollection at a time, so
                    ' callers should build fresh parameters for each call instead of reusing ones
                    ' passed before.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dsCONFIG = New clsDsCONFIG
                        ' The result has the same shape as the key overload: a dataset whose
                        ' CONFIG table may be empty.
                        sdaAdapter.Fill(dsCONFIG, "CONFIG")
                    End Using
                End Using
            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dsCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Searches using the LIKE operator for string parameters
    ''' </summary>
    Friend Shared Overloads Function GetRecordLike(ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDsCONFIG
        Using objTrace As New TraceObject

            Dim dsCONFIG As clsDsCONFIG

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim sliWhere As New List(Of String)

                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The test is on the runtime type of Value, not on the parameter's SqlDbType.
                    ' A String value gets LIKE, and anything else, including DBNull.Value or a
                    ' number, falls back to equality.
                    If TypeOf spParam.Value Is String Then
                        ' For example, "@fldConfigKey" with value "Mail%" becomes "[fldConfigKey]
                        ' LIKE @fldConfigKey" and matches every key beginning with "Mail".
                        ' Wildcards must be in the value itself; without % or _ the test behaves
                        ' like equality under the column's collation.
                        sliWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] LIKE " & spParam.ParameterName)
                    Else
                        sliWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                    End If
                Next
                If sliWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(sliWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' As in the equality variants, the parameters are attached as-is, so the
                    ' pattern text travels as a bound value and is never spliced into the SQL.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dsCONFIG = New clsDsCONFIG
                        sdaAdapter.Fill(dsCONFIG, "CONFIG")
                    End Using
                End Using
            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The message text is shared with GetRecord, so a log entry from this method reads
                ' the same as one from GetRecord.
                Throw New System.ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dsCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Reads the entire table on the given connection and transaction and returns only its first
    ''' row, or Nothing when CONFIG is empty. With no ORDER BY, which row counts as first depends on
    ''' the order the server returns.
    ''' </summary>
    Friend Shared Overloads Function GetDataRow(ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction) As clsDbCONFIG.clsDrCONFIG
        Using objTrace As New TraceObject

            Dim drCONFIG As clsDrCONFIG = Nothing

            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"

                ' Passing the transaction lets the read see uncommitted changes made inside that
                ' transaction. It can be Nothing when the connection has no pending transaction.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' The typed table exists only for the duration of the fill. The method
                        ' keeps a reference to its first row and returns that row after the Using
                        ' block ends.
                        Using dtCONFIG As New clsDtCONFIG
                            sdaAdapter.Fill(dtCONFIG)
                            ' Rows beyond the first are discarded, so callers needing every match
                            ' should use GetDataTable instead.
                            If dtCONFIG.Rows.Count > 0 Then drCONFIG = dtCONFIG.Rows(0)
                        End Using
                    End Using
                End Using
            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return drCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Same equality WHERE generation as the parameter overload of GetRecord, but run inside the
    ''' caller's transaction and reduced to the first matching row, or Nothing when none match.
    ''' </summary>
    Friend Shared Overloads Function GetDataRow(ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDbCONFIG.clsDrCONFIG
        Using objTrace As New TraceObject

            Dim drCONFIG As clsDrCONFIG = Nothing

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim sliWhere As New List(Of String)

                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Each condition compares the column named by the parameter with that
                    ' parameter; conditions are ANDed, so every parameter must match for a row to
                    ' qualify.
                    sliWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                Next
                If sliWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(sliWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    ' The parameters are attached unchanged; only their names were read while
                    ' building the SQL, never their values.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtCONFIG As New clsDtCONFIG
                            sdaAdapter.Fill(dtCONFIG)
                            ' A successful query with zero matches returns Nothing rather than
                            ' throwing, so callers must check the result before using it.
                            If dtCONFIG.Rows.Count > 0 Then drCONFIG = dtCONFIG.Rows(0)
                        End Using
                    End Using
                End Using
            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return drCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Searches using the LIKE operator for string parameters
    ''' </summary>
    Friend Shared Overloads Function GetDataRowLike(ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDbCONFIG.clsDrCONFIG
        ' The Like variant of GetDataRow. String-valued parameters use LIKE and others use
        ' equality, so a pattern such as "%Timeout%" can match several rows, of which only the
        ' first returned by the server is kept.
        Using objTrace As New TraceObject

            Dim drCONFIG As clsDrCONFIG = Nothing

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim sliWhere As New List(Of String)

                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Choosing LIKE per parameter allows mixing. For example, a String
                    ' @fldConfigValue and a non-string parameter in the same call produce one LIKE
                    ' test and one equality test joined by AND.
                    If TypeOf spParam.Value Is String Then
                        sliWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] LIKE " & spParam.ParameterName)
                    Else
                        sliWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                    End If
                Next
                If sliWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(sliWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtCONFIG As New clsDtCONFIG
                            sdaAdapter.Fill(dtCONFIG)
                            ' Because LIKE patterns often match many rows, dropping all but row 0
                            ' here is the main difference from GetDataTableLike.
                            If dtCONFIG.Rows.Count > 0 Then drCONFIG = dtCONFIG.Rows(0)
                        End Using
                    End Using
                End Using
            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return drCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Fetches the row whose fldConfigKey equals the given key inside the caller's transaction. It
    ''' returns Nothing when no row has that key, and the first returned row if several do.
    ''' </summary>
    Friend Shared Overloads Function GetDataRow(ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal strfldConfigKey As String) As clsDbCONFIG.clsDrCONFIG
        Using objTrace As New TraceObject

            Dim drCONFIG As clsDrCONFIG = Nothing

            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    ' Bound the same way as GetRecord's key, so a Nothing key makes the command
                    ' fail and is reported as an ApplicationException.
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtCONFIG As New clsDtCONFIG
                            sdaAdapter.Fill(dtCONFIG)
                            If dtCONFIG.Rows.Count > 0 Then drCONFIG = dtCONFIG.Rows(0)
                        End Using
                    End Using
                End Using
            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return drCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Returns every row of CONFIG as a new typed table. An empty table yields an empty
    ''' clsDtCONFIG, never Nothing.
    ''' </summary>
    Friend Shared Overloads Function GetDataTable(ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction) As clsDbCONFIG.clsDtCONFIG
        Using objTrace As New TraceObject

            Dim dtCONFIG As clsDtCONFIG

            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"

                ' The transaction may be Nothing. When the connection does have a pending local
                ' transaction, it must be this one or SqlClient refuses to run the command.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtCONFIG = New clsDtCONFIG
                        sdaAdapter.Fill(dtCONFIG)
                    End Using
                End Using
            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dtCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Like the unfiltered GetDataTable, but the rows come back in the order named by strOrderBy,
    ''' which appears first in the parameter list unlike the other overloads.
    ''' </summary>
    Friend Shared Overloads Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction) As clsDbCONFIG.clsDtCONFIG
        Using objTrace As New TraceObject

            Dim dtCONFIG As clsDtCONFIG

            Try
                ' The sort text is concatenated verbatim, so it must be a complete ORDER BY list
                ' such as "[fldConfigKey] DESC, [fldConfigValue]". An empty string leaves a bare
                ' ORDER BY, which the server rejects as a syntax error.
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG] ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtCONFIG = New clsDtCONFIG
                        sdaAdapter.Fill(dtCONFIG)
                    End Using
                End Using
            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dtCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Table-returning form of the equality filter: every row matching all parameters is returned.
    ''' With no parameters, the whole table is returned.
    ''' </summary>
    Friend Shared Overloads Function GetDataTable(ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDbCONFIG.clsDtCONFIG
        Using objTrace As New TraceObject

            Dim dtCONFIG As clsDtCONFIG

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim sliWhere As New List(Of String)

                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Column names come only from parameter names, so a name that is not a CONFIG
                    ' column yields an invalid-column error from the server, wrapped like any
                    ' other failure.
                    sliWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                Next
                If sliWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(sliWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtCONFIG = New clsDtCONFIG
                        ' Fill appends into the new table; since a fresh clsDtCONFIG is created on
                        ' each call, no rows from earlier calls can appear.
                        sdaAdapter.Fill(dtCONFIG)
                    End Using
                End Using
            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dtCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Combines the generated equality WHERE with the caller's ORDER BY text in one query.
    ''' </summary>
    Friend Shared Overloads Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDbCONFIG.clsDtCONFIG
        Using objTrace As New TraceObject

            Dim dtCONFIG As clsDtCONFIG

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim sliWhere As New List(Of String)

                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    sliWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                Next
                If sliWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(sliWhere.ToArray, " AND ")
                End If
                ' ORDER BY is appended after the optional WHERE because SQL requires that order.
                ' With no parameters the query is simply the full table sorted by strOrderBy.
                strSQL &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtCONFIG = New clsDtCONFIG
                        sdaAdapter.Fill(dtCONFIG)
                    End Using
                End Using
            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dtCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Searches using the LIKE operator for string parameters
    ''' </summary>
    Friend Shared Overloads Function GetDataTableLike(ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDbCONFIG.clsDtCONFIG
        ' Returns every row matching the mixed LIKE/equality filter. It is the all-rows
        ' counterpart of GetDataRowLike.
        Using objTrace As New TraceObject

            Dim dtCONFIG As clsDtCONFIG

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim sliWhere As New List(Of String)

                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only a value whose runtime type is String switches to LIKE; a Char or a
                    ' SqlString value is compared with equality.
                    If TypeOf spParam.Value Is String Then
                        sliWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] LIKE " & spParam.ParameterName)
                    Else
                        sliWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                    End If
                Next
                If sliWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(sliWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    ' The parameter values, including any % or _ wildcards, reach the server only
                    ' as bound values.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtCONFIG = New clsDtCONFIG
                        sdaAdapter.Fill(dtCONFIG)
                    End Using
                End Using
            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dtCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Searches using the LIKE operator for string parameters, sorted
    ''' </summary>
    Friend Shared Overloads Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDbCONFIG.clsDtCONFIG
        ' Mixed LIKE/equality filter plus caller-supplied ORDER BY text, returning all matching
        ' rows in that order.
        Using objTrace As New TraceObject

            Dim dtCONFIG As clsDtCONFIG

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim sliWhere As New List(Of String)

                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' For example, @fldConfigKey = "App%" with strOrderBy "[fldConfigKey]" gives
                    ' "... WHERE [fldConfigKey] LIKE @fldConfigKey ORDER BY [fldConfigKey]".
                    If TypeOf spParam.Value Is String Then
                        sliWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] LIKE " & spParam.ParameterName)
                    Else
                        sliWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                    End If
                Next
                If sliWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(sliWhere.ToArray, " AND ")
                End If
                ' Appended after the WHERE, as in GetDataTableSort; the same verbatim-text rule
                ' applies to strOrderBy.
                strSQL &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtCONFIG = New clsDtCONFIG
                        sdaAdapter.Fill(dtCONFIG)
                    End Using
                End Using
            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dtCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Key lookup that returns every matching row as a table instead of only the first row. A
    ''' missing key yields an empty table, unlike GetDataRow, which returns Nothing.
    ''' </summary>
    Friend Shared Overloads Function GetDataTable(ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal strfldConfigKey As String) As clsDbCONFIG.clsDtCONFIG
        Using objTrace As New TraceObject

            Dim dtCONFIG As clsDtCONFIG

            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    ' The key is bound the same way as in the other key overloads, so a Nothing
                    ' key makes the command fail when it runs.
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtCONFIG = New clsDtCONFIG
                        sdaAdapter.Fill(dtCONFIG)
                    End Using
                End Using
            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            ' The table is returned without being disposed, so its rows stay usable by the caller;
            ' an empty table means no row had that key.
            Return dtCONFIG
        End Using
    End Function

#End Region

#End Region

End Class
