' Runs read-only SELECT queries against the PRODUCTTYPE table on a caller-supplied SqlConnection
' and returns the rows as a single typed row, a typed table or a typed data set. Filtered variants
' build their WHERE clause from the caller's SqlParameter names, and sorted variants build their
' ORDER BY from a comma-separated string. In both cases every column name is checked against the
' fixed astrColumns list by QuoteColumn or BuildOrderBy before it is added to the SQL text. Filter
' values are never concatenated in; they travel only as command parameters. Every method wraps its
' work in a TraceObject, logs any exception to it, rethrows a ThreadAbortException unchanged and
' wraps all other failures in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCTTYPE


#Region "  Retrieve Functions  "

    ' All CLASSCODE_GENDBCLASSES_RETRIEVE_###  --------------------------------------------------------------------------------------
    ' Will be replaced with all variations of PRODUCTTYPE.GetDataRow, GetDataTable, GetDataSet, GetDataTableSort, GetDataSetSore,
    ' GetDataTableLike, and aGetDataSetLike

    ' GetDataRow functions

    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal intfldProductTypeID As Int32) As clsDrPRODUCTTYPE
        ' The trace object's Using block encloses the Try, so it is disposed on the normal return
        ' path and on both rethrow paths alike.
        Using telTraceEventLog As New modPerformance.TraceObject
            ' Starts as Nothing so that a lookup that matches no row returns Nothing instead of
            ' throwing.
            Dim drReturn As clsDrPRODUCTTYPE = Nothing

            Try
                ' The ID is bound through the @fldProductTypeID placeholder, so the SQL text stays
                ' the same for every ID.
                Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE] WHERE [fldProductTypeID] = @fldProductTypeID"

                Using cmSELECT As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSELECT.CommandTimeout = 5 ' reasonable expectation for this type of call.
                    ' AddWithValue infers the parameter's SQL type from the Int32 argument.
                    cmSELECT.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                    Using daSELECT As New SqlClient.SqlDataAdapter(cmSELECT)
                        Using dtPRODUCTTYPE As New clsDtPRODUCTTYPE
                            ' Fill opens the connection if it is closed and closes it again
                            ' afterwards; a connection that is already open is left open, so the
                            ' caller controls connection lifetime.
                            daSELECT.Fill(dtPRODUCTTYPE)
                            ' When the ID matches no row, the table stays empty and drReturn keeps
                            ' its Nothing value. When several rows match, only the first one is
                            ' returned.
                            If dtPRODUCTTYPE.Rows.Count > 0 Then
                                drReturn = dtPRODUCTTYPE.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' Logged and rethrown as-is rather than wrapped, so callers still see the thread
                ' abort as its own exception type.
                telTraceEventLog.Exception(ex)
                Throw
            Catch exError As Exception
                telTraceEventLog.Exception(exError)
                ' Every other failure, including SQL errors and command timeouts, reaches the
                ' caller as an ApplicationException. Its message carries the method name and the
                ' original message, and the original exception is kept as InnerException.
                Throw New System.ApplicationException("clsDbPRODUCTTYPE.GetDataRow: Error retrieving data from table ""PRODUCTTYPE"": " & exError.Message, exError)
            End Try

            ' Reached only when no exception escaped the Try, so the value is either the first
            ' matching row or Nothing.
            Return drReturn
        End Using
    End Function

    ' GetDataTable functions

    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPRODUCTTYPE
        Using telTraceEventLog As New modPerformance.TraceObject
        Try

                ' Has no WHERE and no ORDER BY, so it returns every row in whatever order the
                ' server produces.
                Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                Using cmSELECT As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSELECT.CommandTimeout = 5 ' reasonable expectation for this type of call.
                    Using daSELECT As New SqlClient.SqlDataAdapter(cmSELECT)
                        ' The table is deliberately not in a Using block: it is handed to the
                        ' caller, who owns it from then on.
                        Dim dtPRODUCTTYPE As New clsDtPRODUCTTYPE
                        daSELECT.Fill(dtPRODUCTTYPE)
                        ' Returning from inside the Using blocks still disposes the adapter and
                        ' the command before control leaves the method.
                        Return dtPRODUCTTYPE
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                telTraceEventLog.Exception(ex)
                Throw
            Catch exError As Exception
                telTraceEventLog.Exception(exError)
                Throw New System.ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows sorted by strOrderBy, which is validated by BuildOrderBy. For example,
    ''' "fldProductTypeOrder DESC" produces "ORDER BY [fldProductTypeOrder] DESC".
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtPRODUCTTYPE
        Using telTraceEventLog As New modPerformance.TraceObject
            Try

                    ' BuildOrderBy runs inside the Try, so a bad or null sort string reaches the
                    ' caller as an ApplicationException whose InnerException holds the original
                    ' error.
                    Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE] ORDER BY " & BuildOrderBy(strOrderBy)

                    Using cmSELECT As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmSELECT.CommandTimeout = 5 ' reasonable expectation for this type of call.
                        Using daSELECT As New SqlClient.SqlDataAdapter(cmSELECT)
                            Dim dtPRODUCTTYPE As New clsDtPRODUCTTYPE
                            daSELECT.Fill(dtPRODUCTTYPE)
                            Return dtPRODUCTTYPE
                        End Using
                    End Using

            Catch ex As System.Threading.ThreadAbortException
                telTraceEventLog.Exception(ex)
                Throw
            Catch exError As Exception
                telTraceEventLog.Exception(exError)
                Throw New System.ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters by equality on each supplied parameter, combining the conditions with AND; each
    ''' parameter name, minus its "@", must be a PRODUCTTYPE column name. When no parameters are
    ''' passed, all rows are returned.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPRODUCTTYPE
        Using telTraceEventLog As New modPerformance.TraceObject
            Try

                    Dim spParam As SqlParameter
                    Dim arlWhere As New List(Of String)
                    Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                    ' Each parameter adds exactly one condition, so the number of WHERE terms
                    ' always equals the number of parameters.
                    For Each spParam In aspParams
                        ' The "@" prefix is required because the same ParameterName serves both as
                        ' the SQL placeholder and, once stripped, as the column name. This
                        ' exception is raised inside the Try, so it is also wrapped in an
                        ' ApplicationException.
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If

                        ' For example, "@fldProductTypeActive" is trimmed to fldProductTypeActive,
                        ' and the condition becomes "[fldProductTypeActive] =
                        ' @fldProductTypeActive". A name that is not a known column makes
                        ' QuoteColumn throw.
                        arlWhere.Add(QuoteColumn(spParam.ParameterName.Trim(New Char() {"@"c})) & " = " & spParam.ParameterName)
                    Next

                    ' With an empty ParamArray the list stays empty, so no WHERE is added. Two
                    ' parameters, @fldProductTypeActive and @fldProductTypeOrder, give "WHERE
                    ' [fldProductTypeActive] = @fldProductTypeActive AND [fldProductTypeOrder] =
                    ' @fldProductTypeOrder".
                    If arlWhere.Count > 0 Then
                        strSQL = strSQL & " WHERE " & Join(arlWhere.ToArray, " AND ")
                    End If

                    Using cmSELECT As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmSELECT.CommandTimeout = 5 ' reasonable expectation for this type of call.
                        ' The caller's own SqlParameter objects are attached to the command, so
                        ' their names must match the placeholders written into the WHERE clause
                        ' above.
                        cmSELECT.Parameters.AddRange(aspParams)
                        Using daSELECT As New SqlClient.SqlDataAdapter(cmSELECT)
                            Dim dtPRODUCTTYPE As New clsDtPRODUCTTYPE
                            daSELECT.Fill(dtPRODUCTTYPE)
                            Return dtPRODUCTTYPE
                        End Using
                    End Using

            Catch ex As System.Threading.ThreadAbortException
                telTraceEventLog.Exception(ex)
                Throw
            Catch exError As Exception
                telTraceEventLog.Exception(exError)
                Throw New System.ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter of the ParamArray overload with BuildOrderBy sorting.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPRODUCTTYPE
        Using telTraceEventLog As New modPerformance.TraceObject
            Try

                    Dim spParam As SqlParameter
                    Dim arlWhere As New List(Of String)
                    Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                    For Each spParam In aspParams
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If

                        arlWhere.Add(QuoteColumn(spParam.ParameterName.Trim(New Char() {"@"c})) & " = " & spParam.ParameterName)
                    Next

                    If arlWhere.Count > 0 Then
                        strSQL = strSQL & " WHERE " & Join(arlWhere.ToArray, " AND ")
                    End If

                    ' The ORDER BY is appended only after the optional WHERE, which keeps the
                    ' clause order valid whether or not any filters were given.
                    strSQL = strSQL & " ORDER BY " & BuildOrderBy(strOrderBy)

                    Using cmSELECT As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmSELECT.CommandTimeout = 5 ' reasonable expectation for this type of call.
                        cmSELECT.Parameters.AddRange(aspParams)
                        Using daSELECT As New SqlClient.SqlDataAdapter(cmSELECT)
                            Dim dtPRODUCTTYPE As New clsDtPRODUCTTYPE
                            daSELECT.Fill(dtPRODUCTTYPE)
                            Return dtPRODUCTTYPE
                        End Using
                    End Using

            Catch ex As System.Threading.ThreadAbortException
                telTraceEventLog.Exception(ex)
                Throw
            Catch exError As Exception
                telTraceEventLog.Exception(exError)
                Throw New System.ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like the equality filter, except that parameters holding a String are matched with
    ''' LIKE. The caller must include any wildcards in the value itself, for example "Van%".
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPRODUCTTYPE
        Using telTraceEventLog As New modPerformance.TraceObject
            Try

                    Dim spParam As SqlParameter
                    Dim arlWhere As New List(Of String)
                    Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                    For Each spParam In aspParams
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If

                        ' The test is on the runtime type of Value. A String gives
                        ' "[fldProductTypeDescription] LIKE @fldProductTypeDescription". Any other
                        ' value, including Nothing or DBNull, falls through to "=".
                        If TypeOf spParam.Value Is String Then
                            arlWhere.Add(QuoteColumn(spParam.ParameterName.Trim(New Char() {"@"c})) & " LIKE " & spParam.ParameterName)
                        Else
                            arlWhere.Add(QuoteColumn(spParam.ParameterName.Trim(New Char() {"@"c})) & " = " & spParam.ParameterName)
                        End If
                    Next

                    If arlWhere.Count > 0 Then
                        strSQL = strSQL & " WHERE " & Join(arlWhere.ToArray, " AND ")
                    End If

                    Using cmSELECT As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmSELECT.CommandTimeout = 5 ' reasonable expectation for this type of call.
                        cmSELECT.Parameters.AddRange(aspParams)
                        Using daSELECT As New SqlClient.SqlDataAdapter(cmSELECT)
                            Dim dtPRODUCTTYPE As New clsDtPRODUCTTYPE
                            daSELECT.Fill(dtPRODUCTTYPE)
                            Return dtPRODUCTTYPE
                        End Using
                    End Using

            Catch ex As System.Threading.ThreadAbortException
                telTraceEventLog.Exception(ex)
                Throw
            Catch exError As Exception
                telTraceEventLog.Exception(exError)
                Throw New System.ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE/equality filter with BuildOrderBy sorting; the sort terms follow the WHERE
    ''' clause.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPRODUCTTYPE
        Using telTraceEventLog As New modPerformance.TraceObject
            Try

                    Dim spParam As SqlParameter
                    Dim arlWhere As New List(Of String)
                    Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                    For Each spParam In aspParams
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If

                        ' Uses the same String-versus-other rule as GetDataTableLike, applied
                        ' independently to each parameter, so LIKE and "=" conditions can be mixed
                        ' in one query.
                        If TypeOf spParam.Value Is String Then
                            arlWhere.Add(QuoteColumn(spParam.ParameterName.Trim(New Char() {"@"c})) & " LIKE " & spParam.ParameterName)
                        Else
                            arlWhere.Add(QuoteColumn(spParam.ParameterName.Trim(New Char() {"@"c})) & " = " & spParam.ParameterName)
                        End If
                    Next

                    If arlWhere.Count > 0 Then
                        strSQL = strSQL & " WHERE " & Join(arlWhere.ToArray, " AND ")
                    End If

                    ' Appended after the WHERE. An invalid sort string throws from BuildOrderBy
                    ' before any command is created.
                    strSQL = strSQL & " ORDER BY " & BuildOrderBy(strOrderBy)

                    Using cmSELECT As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmSELECT.CommandTimeout = 5 ' reasonable expectation for this type of call.
                        cmSELECT.Parameters.AddRange(aspParams)
                        Using daSELECT As New SqlClient.SqlDataAdapter(cmSELECT)
                            Dim dtPRODUCTTYPE As New clsDtPRODUCTTYPE
                            daSELECT.Fill(dtPRODUCTTYPE)
                            Return dtPRODUCTTYPE
                        End Using
                    End Using

            Catch ex As System.Threading.ThreadAbortException
                telTraceEventLog.Exception(ex)
                Throw
            Catch exError As Exception
                telTraceEventLog.Exception(exError)
                Throw New System.ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ' GetDataTable "Fill" functions

    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal intfldProductTypeID As Int32) As clsDtPRODUCTTYPE
        ' Unlike GetDataRow, this returns the whole typed table. When the ID matches nothing the
        ' table is empty, not Nothing, and callers must check Rows.Count themselves.
        Using telTraceEventLog As New modPerformance.TraceObject
        Try

                Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE] WHERE [fldProductTypeID] = @fldProductTypeID"

                Using cmSELECT As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSELECT.CommandTimeout = 5 ' reasonable expectation for this type of call.
                    cmSELECT.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                    Using daSELECT As New SqlClient.SqlDataAdapter(cmSELECT)
                        Dim dtPRODUCTTYPE As New clsDtPRODUCTTYPE
                        ' All matching rows are kept here, not just the first one.
                        daSELECT.Fill(dtPRODUCTTYPE)
                        Return dtPRODUCTTYPE
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                telTraceEventLog.Exception(ex)
                Throw
            Catch exError As Exception
                telTraceEventLog.Exception(exError)
                Throw New System.ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intfldProductTypeID As Int32) As clsDtPRODUCTTYPE
        ' Applies the fixed ID filter first, then the validated sort.
        Using telTraceEventLog As New modPerformance.TraceObject
            Try

                    ' The ID filter comes before the ORDER BY in the text because SQL requires
                    ' WHERE to precede ORDER BY.
                    Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE] WHERE [fldProductTypeID] = @fldProductTypeID ORDER BY " & BuildOrderBy(strOrderBy)

                    Using cmSELECT As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmSELECT.CommandTimeout = 5 ' reasonable expectation for this type of call.
                        cmSELECT.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                        Using daSELECT As New SqlClient.SqlDataAdapter(cmSELECT)
                            Dim dtPRODUCTTYPE As New clsDtPRODUCTTYPE
                            daSELECT.Fill(dtPRODUCTTYPE)
                            Return dtPRODUCTTYPE
                        End Using
                    End Using

            Catch ex As System.Threading.ThreadAbortException
                telTraceEventLog.Exception(ex)
                Throw
            Catch exError As Exception
                telTraceEventLog.Exception(exError)
                Throw New System.ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ' GetDataSet functions

    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPRODUCTTYPE
        ' Same unfiltered query as GetDataTable, but the rows are returned inside a typed data
        ' set.
        Using telTraceEventLog As New modPerformance.TraceObject
        Try

                Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                Using cmSELECT As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSELECT.CommandTimeout = 5 ' reasonable expectation for this type of call.
                    Using daSELECT As New SqlClient.SqlDataAdapter(cmSELECT)
                        Dim dsPRODUCTTYPE As New clsDsPRODUCTTYPE
                        ' Fill is given the table name "PRODUCTTYPE" so the rows land in the data
                        ' set table with that name; the adapter creates the table if the data set
                        ' does not already contain one.
                        daSELECT.Fill(dsPRODUCTTYPE, "PRODUCTTYPE")
                        Return dsPRODUCTTYPE
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                telTraceEventLog.Exception(ex)
                Throw
            Catch exError As Exception
                telTraceEventLog.Exception(exError)
                Throw New System.ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns an unfiltered data set sorted by the validated strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsPRODUCTTYPE
        Using telTraceEventLog As New modPerformance.TraceObject
        Try

                ' The sort string is converted to bracketed column names before the SQL is built,
                ' so an unknown column fails here rather than at the server.
                Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE] ORDER BY " & BuildOrderBy(strOrderBy)

                Using cmSELECT As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSELECT.CommandTimeout = 5 ' reasonable expectation for this type of call.
                    Using daSELECT As New SqlClient.SqlDataAdapter(cmSELECT)
                        Dim dsPRODUCTTYPE As New clsDsPRODUCTTYPE
                        daSELECT.Fill(dsPRODUCTTYPE, "PRODUCTTYPE")
                        Return dsPRODUCTTYPE
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                telTraceEventLog.Exception(ex)
                Throw
            Catch exError As Exception
                telTraceEventLog.Exception(exError)
                Throw New System.ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Data set counterpart of the equality-filter GetDataTable. The rules are the same:
    ''' "@"-prefixed names that map to known columns, conditions joined by AND, and no WHERE when no
    ''' parameters are passed.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPRODUCTTYPE
        Using telTraceEventLog As New modPerformance.TraceObject
        Try

                Dim spParam As SqlParameter
                Dim arlWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Each condition compares the bracketed column with the parameter placeholder
                    ' of the same name.
                    arlWhere.Add(QuoteColumn(spParam.ParameterName.Trim(New Char() {"@"c})) & " = " & spParam.ParameterName)
                Next

                If arlWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(arlWhere.ToArray, " AND ")
                End If

                Using cmSELECT As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSELECT.CommandTimeout = 5 ' reasonable expectation for this type of call.
                    ' Parameters are added after the SQL is fully built; their names already match
                    ' the placeholders written into it.
                    cmSELECT.Parameters.AddRange(aspParams)
                    Using daSELECT As New SqlClient.SqlDataAdapter(cmSELECT)
                        Dim dsPRODUCTTYPE As New clsDsPRODUCTTYPE
                        daSELECT.Fill(dsPRODUCTTYPE, "PRODUCTTYPE")
                        Return dsPRODUCTTYPE
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                telTraceEventLog.Exception(ex)
                Throw
            Catch exError As Exception
                telTraceEventLog.Exception(exError)
                Throw New System.ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Data set counterpart of the filtered, sorted GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPRODUCTTYPE
        Using telTraceEventLog As New modPerformance.TraceObject
        Try

                Dim spParam As SqlParameter
                Dim arlWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    arlWhere.Add(QuoteColumn(spParam.ParameterName.Trim(New Char() {"@"c})) & " = " & spParam.ParameterName)
                Next

                If arlWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(arlWhere.ToArray, " AND ")
                End If

                ' Sorting is applied to the filtered result, after the WHERE clause.
                strSQL = strSQL & " ORDER BY " & BuildOrderBy(strOrderBy)

                Using cmSELECT As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSELECT.CommandTimeout = 5 ' reasonable expectation for this type of call.
                    cmSELECT.Parameters.AddRange(aspParams)
                    Using daSELECT As New SqlClient.SqlDataAdapter(cmSELECT)
                        Dim dsPRODUCTTYPE As New clsDsPRODUCTTYPE
                        daSELECT.Fill(dsPRODUCTTYPE, "PRODUCTTYPE")
                        Return dsPRODUCTTYPE
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                telTraceEventLog.Exception(ex)
                Throw
            Catch exError As Exception
                telTraceEventLog.Exception(exError)
                Throw New System.ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & exError.Message, exError)
            End Try
        End Using
        End Function

    ''' <summary>
    ''' Data set counterpart of GetDataTableLike: String values are matched with LIKE and all other
    ''' values with equality.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPRODUCTTYPE
        Using telTraceEventLog As New modPerformance.TraceObject
        Try

                Dim spParam As SqlParameter
                Dim arlWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The choice is made per parameter from the runtime type of its Value, exactly
                    ' as in the table-returning LIKE methods.
                    If TypeOf spParam.Value Is String Then
                        arlWhere.Add(QuoteColumn(spParam.ParameterName.Trim(New Char() {"@"c})) & " LIKE " & spParam.ParameterName)
                    Else
                        arlWhere.Add(QuoteColumn(spParam.ParameterName.Trim(New Char() {"@"c})) & " = " & spParam.ParameterName)
                    End If
                Next

                If arlWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(arlWhere.ToArray, " AND ")
                End If

                Using cmSELECT As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSELECT.CommandTimeout = 5 ' reasonable expectation for this type of call.
                    cmSELECT.Parameters.AddRange(aspParams)
                    Using daSELECT As New SqlClient.SqlDataAdapter(cmSELECT)
                        Dim dsPRODUCTTYPE As New clsDsPRODUCTTYPE
                        ' The filtered rows are stored under the "PRODUCTTYPE" table name, the
                        ' same name the other data set methods use.
                        daSELECT.Fill(dsPRODUCTTYPE, "PRODUCTTYPE")
                        Return dsPRODUCTTYPE
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                telTraceEventLog.Exception(ex)
                Throw
            Catch exError As Exception
                telTraceEventLog.Exception(exError)
                Throw New System.ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ' End CLASSCODE_GENDBCLASSES_RETRIEVE_###  --------------------------------------------------------------------------------------

#End Region

    ''' <summary>
    ''' The complete list of column names allowed in generated SQL. Filter names and sort names are
    ''' both checked against this list, and the entries give the canonical spelling that is emitted.
    ''' </summary>
    Private Shared ReadOnly astrColumns() As String = {"fldProductTypeID", "fldProductTypeDescription", "fldProductTypeActive", "fldProductTypeOrder", "fldProductTypeIsSubOp"}

    ''' <summary>
    ''' Maps a caller-supplied name to its bracketed canonical column name, or throws if the name is
    ''' not a PRODUCTTYPE column.
    ''' </summary>
    Private Shared Function QuoteColumn(ByVal strName As String) As String
        For Each strColumn As String In astrColumns
            ' The match ignores case, but the returned text uses the spelling from astrColumns.
            ' For example, "fldproducttypeorder" becomes "[fldProductTypeOrder]".
            If String.Equals(strColumn, strName, StringComparison.OrdinalIgnoreCase) Then
                Return "[" & strColumn & "]"
            End If
        Next
        ' Reached only when no entry in astrColumns matched, so no unknown identifier is ever
        ' returned.
        Throw New ArgumentException("Unknown column for table PRODUCTTYPE: " & strName)
    End Function

    ''' <summary>
    ''' Turns a sort string such as "fldProductTypeOrder desc, [fldProductTypeDescription]" into
    ''' "[fldProductTypeOrder] DESC, [fldProductTypeDescription]", rejecting anything that is not a
    ''' known column with an optional ASC or DESC.
    ''' </summary>
    Private Shared Function BuildOrderBy(ByVal strOrderBy As String) As String
        Dim lstTerms As New List(Of String)
        ' Each comma-separated item is one sort term. An empty string or a trailing comma produces
        ' an empty item, which the length check below rejects. A null string fails here on Split.
        For Each strItem As String In strOrderBy.Split(","c)
            ' An empty separator array makes Split break on whitespace, and RemoveEmptyEntries
            ' drops runs of spaces, so "  fldProductTypeOrder   DESC " yields exactly two parts.
            Dim astrParts() As String = strItem.Split(New Char() {}, StringSplitOptions.RemoveEmptyEntries)
            ' Zero parts means an empty item, and more than two means extra words. Both are
            ' rejected, with the whole original string quoted in the message.
            If astrParts.Length = 0 OrElse astrParts.Length > 2 Then
                Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
            End If
            Dim strName As String = astrParts(0)
            ' Strips one surrounding pair of brackets so that "[fldProductTypeID]" and
            ' "fldProductTypeID" are treated alike. The length test leaves "[]" unchanged, and
            ' QuoteColumn then rejects it.
            If strName.StartsWith("[") AndAlso strName.EndsWith("]") AndAlso strName.Length > 2 Then
                strName = strName.Substring(1, strName.Length - 2)
            End If
            ' The name is re-bracketed from the canonical list, so only column names from
            ' astrColumns can reach the ORDER BY.
            Dim strTerm As String = QuoteColumn(strName)
            If astrParts.Length = 2 Then
                ' The direction is case-insensitive ("desc" and "Desc" are both accepted) and is
                ' written back in upper case. When no direction is given, the term carries none
                ' and the server's default order applies.
                Dim strDirection As String = astrParts(1).ToUpperInvariant()
                If strDirection <> "ASC" AndAlso strDirection <> "DESC" Then
                    Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                End If
                strTerm = strTerm & " " & strDirection
            End If
            lstTerms.Add(strTerm)
        Next
        ' Terms keep the caller's order, so the first term is the primary sort key. The result is
        ' joined with ", " and has no leading ORDER BY, which callers add themselves.
        Return String.Join(", ", lstTerms.ToArray())
    End Function

End Class
