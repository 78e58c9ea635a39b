' Reads rows of the POSKit table into typed ADO.NET containers: a clsDsPOSKit dataset, a
' clsDtPOSKit table, or a single clsDrPOSKit row (or Nothing). Every method builds a SELECT of the
' same fifteen columns. It then narrows the query by a POSKitID parameter, by equality or LIKE
' clauses built from the names of caller-supplied SqlParameters, or not at all, and some methods
' append an ORDER BY list that is checked first. The dataset methods open and close their own
' connection from g_strConnectionString, while the row and table methods run on a connection the
' caller owns. Each call runs inside a modPerformance.TraceObject that records any exception. The
' exception is then rethrown, wrapped in an ApplicationException unless it is a thread abort.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPOSKit

#Region " GetDataSet Methods "

#Region " GetDataSet( guidPOSKitID ) "

    ''' <summary>
    ''' Loads the POSKit row whose key equals guidPOSKitID into a fresh clsDsPOSKit. When no row
    ''' matches, the dataset is still returned but holds no POSKit rows, so callers must test the
    ''' row count rather than compare with Nothing.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal guidPOSKitID As System.Guid) As clsDsPOSKit
        ' The tracer is created before the Try and disposed only at the outer End Using, so it
        ' spans the query, both exception handlers and the return assignment.
        Using tlrTracer As New modPerformance.TraceObject()
            Dim dsDataSet As clsDsPOSKit

            ' Any error from building the command, opening the connection or filling the dataset
            ' lands in one of the two Catch blocks below, and both rethrow. So the assignment
            ' after End Try runs only on success, which is why dsDataSet, declared without a
            ' value, is always set when it is read.
            Try
                Dim strSQL As String = "SELECT " & _
                                          "[POSKitID], " & _
                                          "[ProductCode], " & _
                                          "[POSKitDescription], " & _
                                          "[POSKitAltDescription], " & _
                                          "[POSKitStartDate], " & _
                                          "[POSKitEndDate], " & _
                                          "[POSKitDateDependent], " & _
                                          "[POSKitCost], " & _
                                          "[POSKitAllowInterchange], " & _
                                          "[POSKitIsActive], " & _
                                          "[POSKitCreated], " & _
                                          "[POSKitModified], " & _
                                          "[PosKitForeColor], " & _
                                          "[PosKitBackColor], " & _
                                          "[PosKitSortOrder] " & _
                                      "FROM " & _
                                          "[POSKit] " & _
                                      "WHERE " & _
                                          "[POSKitID] = @POSKitID"

                ' A new SqlConnection is opened for this call alone. The Using disposes it even
                ' when Fill throws, because the explicit Close below is skipped on that path.
                Using cnConnection As New SqlConnection(g_strConnectionString)

                    ' Open the connection
                    cnConnection.Open()

                    Using cmCommand As New SqlCommand(strSQL, cnConnection)
                        ' The timeout is in seconds. A query running longer than 5 seconds raises
                        ' a SqlException, which the general Catch wraps like any other failure.
                        cmCommand.CommandTimeout = 5

                        ' AddWithValue infers the SQL type from the Guid, so the key reaches the
                        ' server as a uniqueidentifier parameter, not as text spliced into the
                        ' statement.
                        cmCommand.Parameters.AddWithValue("@POSKitID", guidPOSKitID)

                        Using daDataAdaptor As New SqlDataAdapter(cmCommand)
                            dsDataSet = New clsDsPOSKit()
                            ' The table name "POSKit" routes the result into the dataset's POSKit
                            ' table. An exception from Fill propagates before GetDataSet is
                            ' assigned, so a partly filled dataset is never returned.
                            daDataAdaptor.Fill(dsDataSet, "POSKit")
                        End Using
                    End Using
                    ' Close runs only when Fill succeeded. On the error path, the enclosing End
                    ' Using releases the connection instead.
                    cnConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' Thread aborts get their own handler ahead of the general one; without it, the
                ' Catch ex As Exception below would wrap the abort in an ApplicationException.
                ' Here the abort is only logged and rethrown with a bare Throw, which keeps the
                ' original exception and its stack trace.
                tlrTracer.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                ' Every other failure is logged once here and replaced by an ApplicationException.
                ' Its message names the method and table and appends the original message, and the
                ' original exception stays reachable as InnerException.
                tlrTracer.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & ex.Message, ex)

            End Try
            ' This line is reached only when the Try completed, so dsDataSet is set. The value is
            ' fixed by assigning it to the function name, and the tracer is disposed afterwards at
            ' End Using.
            GetDataSet = dsDataSet

        End Using
    End Function


#End Region

#Region " GetDataSetSort( strOrderBy, guidPOSKitID ) "

    ''' <summary>
    ''' Runs the same key lookup as GetDataSet with an ORDER BY built from strOrderBy appended.
    ''' Because the filter is on the key, the sort only orders whatever rows share that key.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidPOSKitID As System.Guid) As clsDsPOSKit
        Using tlrTracer As New modPerformance.TraceObject()
            Dim dsDataSet As clsDsPOSKit

            Try
                ' A sort expression cannot be passed as a parameter, so it is limited to a
                ' comma-separated list of column names, each plain or bracketed, optionally dotted
                ' and followed by ASC or DESC. "[PosKitSortOrder] DESC, ProductCode" passes, while
                ' anything else, such as a quote, a semicolon, a parenthesis or a further word after
                ' a column, is rejected. strOrderBy must name at least one column: an
                ' empty string passes this check but leaves a bare ORDER BY, which the server
                ' rejects. Nothing makes IsMatch throw. Both cases end up as ApplicationException.
                If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' The rejected text is echoed into this message. Because the wrapping Catch
                    ' appends ex.Message, the text also appears at the end of the
                    ' ApplicationException the caller finally sees.
                    Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                End If

                ' The accepted list is concatenated into the SQL as raw text, so a name that fits
                ' the pattern but is not a column of POSKit fails on the server. The space after
                ' @POSKitID keeps ORDER BY from fusing onto the parameter name. For example,
                ' strOrderBy = "[PosKitSortOrder] DESC" makes the statement end "WHERE [POSKitID]
                ' = @POSKitID ORDER BY [PosKitSortOrder] DESC".
                Dim strSQL As String = "SELECT " & _
                                          "[POSKitID], " & _
                                          "[ProductCode], " & _
                                          "[POSKitDescription], " & _
                                          "[POSKitAltDescription], " & _
                                          "[POSKitStartDate], " & _
                                          "[POSKitEndDate], " & _
                                          "[POSKitDateDependent], " & _
                                          "[POSKitCost], " & _
                                          "[POSKitAllowInterchange], " & _
                                          "[POSKitIsActive], " & _
                                          "[POSKitCreated], " & _
                                          "[POSKitModified], " & _
                                          "[PosKitForeColor], " & _
                                          "[PosKitBackColor], " & _
                                          "[PosKitSortOrder] " & _
                                      "FROM " & _
                                          "[POSKit] " & _
                                      "WHERE " & _
                                          "[POSKitID] = @POSKitID " & _
                                      "ORDER BY " & strOrderBy

                Using cnConnection As New SqlConnection(g_strConnectionString)

                    ' Open the connection
                    cnConnection.Open()

                    Using cmCommand As New SqlCommand(strSQL, cnConnection)
                        cmCommand.CommandTimeout = 5

                        cmCommand.Parameters.AddWithValue("@POSKitID", guidPOSKitID)

                        Using daDataAdaptor As New SqlDataAdapter(cmCommand)
                            dsDataSet = New clsDsPOSKit()
                            daDataAdaptor.Fill(dsDataSet, "POSKit")
                        End Using
                    End Using
                    cnConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                tlrTracer.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                tlrTracer.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & ex.Message, ex)

            End Try
            GetDataSetSort = dsDataSet

        End Using
    End Function


#End Region

#End Region

#Region " GetRecord Methods "

#Region " GetRecord( guidPOSKitID ) "

    ''' <summary>
    ''' Runs the same keyed query as GetDataSet(guidPOSKitID) and returns the dataset the same way.
    ''' Only the method name in the wrapped error message differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal guidPOSKitID As System.Guid) As clsDsPOSKit
        Using tlrTracer As New modPerformance.TraceObject()
            Dim dsDataSet As clsDsPOSKit

            Try
                Dim strSQL As String = "SELECT " & _
                                           "[POSKitID], " & _
                                           "[ProductCode], " & _
                                           "[POSKitDescription], " & _
                                           "[POSKitAltDescription], " & _
                                           "[POSKitStartDate], " & _
                                           "[POSKitEndDate], " & _
                                           "[POSKitDateDependent], " & _
                                           "[POSKitCost], " & _
                                           "[POSKitAllowInterchange], " & _
                                           "[POSKitIsActive], " & _
                                           "[POSKitCreated], " & _
                                           "[POSKitModified], " & _
                                           "[PosKitForeColor], " & _
                                           "[PosKitBackColor], " & _
                                           "[PosKitSortOrder] " & _
                                       "FROM " & _
                                           "[POSKit] " & _
                                       "WHERE " & _
                                           "[POSKitID] = @POSKitID"

                Using cnConnection As New SqlConnection(g_strConnectionString)

                    ' Open the connection
                    cnConnection.Open()

                    Using cmCommand As New SqlCommand(strSQL, cnConnection)
                        cmCommand.CommandTimeout = 5

                        cmCommand.Parameters.AddWithValue("@POSKitID", guidPOSKitID)

                        Using daDataAdaptor As New SqlDataAdapter(cmCommand)
                            dsDataSet = New clsDsPOSKit()
                            daDataAdaptor.Fill(dsDataSet, "POSKit")
                        End Using
                    End Using
                    cnConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                tlrTracer.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                tlrTracer.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetRecord: Error retrieving data from table ""POSKit"": " & ex.Message, ex)

            End Try
            GetRecord = dsDataSet

        End Using
    End Function

#End Region

#Region " GetRecord( aspParams ) "

    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKit
        Using tlrTracer As New modPerformance.TraceObject()
            Dim dsDataSet As clsDsPOSKit

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                ' lstClauses holds one condition per parameter, in the order given, so the AND
                ' join follows the caller's ordering.
                Dim lstClauses As New List(Of String)()

                strSQL = "SELECT " & _
                             "[POSKitID], " & _
                             "[ProductCode], " & _
                             "[POSKitDescription], " & _
                             "[POSKitAltDescription], " & _
                             "[POSKitStartDate], " & _
                             "[POSKitEndDate], " & _
                             "[POSKitDateDependent], " & _
                             "[POSKitCost], " & _
                             "[POSKitAllowInterchange], " & _
                             "[POSKitIsActive], " & _
                             "[POSKitCreated], " & _
                             "[POSKitModified], " & _
                             "[PosKitForeColor], " & _
                             "[PosKitBackColor], " & _
                             "[PosKitSortOrder] " & _
                         "FROM " & _
                             "[POSKit]"

                ' A Nothing entry in aspParams fails on ParameterName with a
                ' NullReferenceException. That exception reaches the caller wrapped in an
                ' ApplicationException, like any other error.
                For Each spParam In aspParams

                    ' The leading "@" is required because each name is used twice in the clause:
                    ' without the "@", in brackets, as the column, and with it as the SQL
                    ' parameter reference. This ApplicationException is itself caught below and
                    ' wrapped in a second ApplicationException.
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim strips every "@" at both ends, not just the first, so "@ProductCode"
                    ' becomes "[ProductCode]". The remaining name goes into the SQL text
                    ' unchanged, so it must spell a POSKit column exactly or the server rejects
                    ' the statement.
                    lstClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

                Next
                ' Skipping the WHERE for an empty list avoids a dangling keyword. The unfiltered
                ' query is then valid and returns the whole table.
                If (lstClauses.Count > 0) Then
                    strSQL &= " WHERE " & Join(lstClauses.ToArray(), " AND ")
                End If

                Using cnConnection As New SqlConnection(g_strConnectionString)

                    ' Open the connection
                    cnConnection.Open()

                    Using cmCommand As New SqlCommand(strSQL, cnConnection)
                        cmCommand.CommandTimeout = 5

                        ' The same SqlParameter objects the clauses refer to are attached here, so
                        ' names and values line up by construction. AddRange rejects a parameter
                        ' that still belongs to another command's collection, so these objects
                        ' cannot be passed again to a later call.
                        cmCommand.Parameters.AddRange(aspParams)

                        Using daDataAdaptor As New SqlDataAdapter(cmCommand)
                            dsDataSet = New clsDsPOSKit()
                            daDataAdaptor.Fill(dsDataSet, "POSKit")
                        End Using
                    End Using
                    cnConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                tlrTracer.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                tlrTracer.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetRecord: Error retrieving data from table ""POSKit"": " & ex.Message, ex)

            End Try
            GetRecord = dsDataSet

        End Using
    End Function

#End Region

#Region " GetRecordLike( aspParams ) "

    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKit
        Using tlrTracer As New modPerformance.TraceObject()
            Dim dsDataSet As clsDsPOSKit

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstClauses As New List(Of String)()

                strSQL = "SELECT " & _
                             "[POSKitID], " & _
                             "[ProductCode], " & _
                             "[POSKitDescription], " & _
                             "[POSKitAltDescription], " & _
                             "[POSKitStartDate], " & _
                             "[POSKitEndDate], " & _
                             "[POSKitDateDependent], " & _
                             "[POSKitCost], " & _
                             "[POSKitAllowInterchange], " & _
                             "[POSKitIsActive], " & _
                             "[POSKitCreated], " & _
                             "[POSKitModified], " & _
                             "[PosKitForeColor], " & _
                             "[PosKitBackColor], " & _
                             "[PosKitSortOrder] " & _
                         "FROM " & _
                             "[POSKit]"

                For Each spParam In aspParams

                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only the runtime type of Value decides the operator, not the parameter's
                    ' SqlDbType. In LIKE, the characters "%", "_" and "[" act as wildcards, so a
                    ' value such as "A_1" also matches "AB1", while a string with none of them
                    ' matches only equal text.
                    If (TypeOf (spParam.Value) Is String) Then
                        lstClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Values that are not strings, such as numbers, Guids, Booleans, dates or
                        ' DBNull.Value, get "=". Under the server's default ANSI_NULLS setting,
                        ' "column = NULL" is never true, so a DBNull.Value parameter matches no
                        ' rows rather than selecting nulls.
                        lstClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If

                Next
                If (lstClauses.Count > 0) Then
                    strSQL &= " WHERE " & Join(lstClauses.ToArray(), " AND ")
                End If

                ' Connection handling is the same as in GetRecord(aspParams); only the operators
                ' in the WHERE text differ.
                Using cnConnection As New SqlConnection(g_strConnectionString)

                    ' Open the connection
                    cnConnection.Open()

                    Using cmCommand As New SqlCommand(strSQL, cnConnection)
                        cmCommand.CommandTimeout = 5

                        cmCommand.Parameters.AddRange(aspParams)

                        Using daDataAdaptor As New SqlDataAdapter(cmCommand)
                            dsDataSet = New clsDsPOSKit()
                            daDataAdaptor.Fill(dsDataSet, "POSKit")
                        End Using
                    End Using
                    cnConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                tlrTracer.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                tlrTracer.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetRecord: Error retrieving data from table ""POSKit"": " & ex.Message, ex)

            End Try
            GetRecordLike = dsDataSet

        End Using
    End Function

#End Region

#End Region

#Region " GetDataRow Methods "

#Region " GetDataRow( scConnection ) "

    ''' <summary>
    ''' Returns the first row the unfiltered query produces, or Nothing when POSKit is empty. The
    ''' statement has no ORDER BY, so which row comes first is up to the server.
    ''' </summary>
    Friend Shared Function GetDataRow( _
                ByVal scConnection As SqlConnection _
            ) As clsDbPOSKit.clsDrPOSKit
        Using tlrTracer As New modPerformance.TraceObject()
            Dim dtResult As clsDbPOSKit.clsDrPOSKit = Nothing

            Try
                Dim strSQL As String = "SELECT " & _
                                          "[POSKitID], " & _
                                          "[ProductCode], " & _
                                          "[POSKitDescription], " & _
                                          "[POSKitAltDescription], " & _
                                          "[POSKitStartDate], " & _
                                          "[POSKitEndDate], " & _
                                          "[POSKitDateDependent], " & _
                                          "[POSKitCost], " & _
                                          "[POSKitAllowInterchange], " & _
                                          "[POSKitIsActive], " & _
                                          "[POSKitCreated], " & _
                                          "[POSKitModified], " & _
                                          "[PosKitForeColor], " & _
                                          "[PosKitBackColor], " & _
                                          "[PosKitSortOrder] " & _
                                      "FROM " & _
                                          "[POSKit]"

                ' The command runs on the caller's connection. SqlDataAdapter.Fill opens that
                ' connection if it is closed and closes it again afterwards, but leaves an already
                ' open connection open, so the caller controls its lifetime and this method never
                ' disposes it.
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5

                    Using daDataAdaptor As New SqlDataAdapter(cmCommand)
                        ' The cast below relies on clsDtPOSKit producing clsDrPOSKit rows as Fill
                        ' adds them; rows of a plain DataTable could not be cast this way.
                        Using dtDataTable As New clsDbPOSKit.clsDtPOSKit()
                            daDataAdaptor.Fill(dtDataTable)
                            ' Rows(0) is read only after the count test, so an empty result leaves
                            ' dtResult at Nothing instead of throwing. When several rows come
                            ' back, all but the first are dropped.
                            If (dtDataTable.Rows.Count > 0) Then
                                dtResult = CType(dtDataTable.Rows(0), clsDbPOSKit.clsDrPOSKit)
                            End If
                        End Using
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                tlrTracer.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                tlrTracer.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataRow: Error retrieving data from table ""POSKit"": " & ex.Message, ex)

            End Try
            GetDataRow = dtResult

        End Using
    End Function

#End Region

#Region " GetDataRow( scConnection, aspParams ) "

    ''' <summary>
    ''' Applies the equality filter of GetRecord(aspParams) on the caller's connection and returns
    ''' only the first matching row, or Nothing when none match. When several rows match, the query
    ''' has no ORDER BY, so which one is returned is up to the server.
    ''' </summary>
    Friend Shared Function GetDataRow( _
                ByVal scConnection As SqlConnection, _
                ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDbPOSKit.clsDrPOSKit
        Using tlrTracer As New modPerformance.TraceObject()
            Dim dtResult As clsDbPOSKit.clsDrPOSKit = Nothing

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstClauses As New List(Of String)()

                strSQL = "SELECT " & _
                             "[POSKitID], " & _
                             "[ProductCode], " & _
                             "[POSKitDescription], " & _
                             "[POSKitAltDescription], " & _
                             "[POSKitStartDate], " & _
                             "[POSKitEndDate], " & _
                             "[POSKitDateDependent], " & _
                             "[POSKitCost], " & _
                             "[POSKitAllowInterchange], " & _
                             "[POSKitIsActive], " & _
                             "[POSKitCreated], " & _
                             "[POSKitModified], " & _
                             "[PosKitForeColor], " & _
                             "[PosKitBackColor], " & _
                             "[PosKitSortOrder] " & _
                         "FROM " & _
                             "[POSKit]"

                For Each spParam In aspParams

                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

                Next
                If (lstClauses.Count > 0) Then
                    strSQL &= " WHERE " & Join(lstClauses.ToArray(), " AND ")
                End If

                ' As in GetDataRow(scConnection), Fill opens a closed connection and closes it
                ' again, and leaves an open one open.
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    ' The parameters are attached after the WHERE text is final, so every @name in
                    ' the clauses has a matching parameter on the command.
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daDataAdaptor As New SqlDataAdapter(cmCommand)
                        Using dtDataTable As New clsDbPOSKit.clsDtPOSKit()
                            daDataAdaptor.Fill(dtDataTable)
                            If (dtDataTable.Rows.Count > 0) Then
                                dtResult = CType(dtDataTable.Rows(0), clsDbPOSKit.clsDrPOSKit)
                            End If
                        End Using
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                tlrTracer.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                tlrTracer.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataRow: Error retrieving data from table ""POSKit"": " & ex.Message, ex)

            End Try
            GetDataRow = dtResult

        End Using
    End Function

#End Region

#Region " GetDataRowLike( scConnection, aspParams ) "

    Friend Shared Function GetDataRowLike( _
                ByVal scConnection As SqlConnection, _
                ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDbPOSKit.clsDrPOSKit
        Using tlrTracer As New modPerformance.TraceObject()
            Dim dtResult As clsDbPOSKit.clsDrPOSKit = Nothing

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstClauses As New List(Of String)()

                strSQL = "SELECT " & _
                             "[POSKitID], " & _
                             "[ProductCode], " & _
                             "[POSKitDescription], " & _
                             "[POSKitAltDescription], " & _
                             "[POSKitStartDate], " & _
                             "[POSKitEndDate], " & _
                             "[POSKitDateDependent], " & _
                             "[POSKitCost], " & _
                             "[POSKitAllowInterchange], " & _
                             "[POSKitIsActive], " & _
                             "[POSKitCreated], " & _
                             "[POSKitModified], " & _
                             "[PosKitForeColor], " & _
                             "[PosKitBackColor], " & _
                             "[PosKitSortOrder] " & _
                         "FROM " & _
                             "[POSKit]"

                For Each spParam In aspParams

                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' As in GetRecordLike, only a String Value switches the operator to LIKE;
                    ' every other value keeps "=".
                    If (TypeOf (spParam.Value) Is String) Then
                        lstClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If

                Next
                If (lstClauses.Count > 0) Then
                    strSQL &= " WHERE " & Join(lstClauses.ToArray(), " AND ")
                End If

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daDataAdaptor As New SqlDataAdapter(cmCommand)
                        Using dtDataTable As New clsDbPOSKit.clsDtPOSKit()
                            daDataAdaptor.Fill(dtDataTable)
                            If (dtDataTable.Rows.Count > 0) Then
                                dtResult = CType(dtDataTable.Rows(0), clsDbPOSKit.clsDrPOSKit)
                            End If
                        End Using
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                tlrTracer.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                tlrTracer.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataRow: Error retrieving data from table ""POSKit"": " & ex.Message, ex)

            End Try
            GetDataRowLike = dtResult

        End Using
    End Function

#End Region

#Region " GetDataRow( scConnection, guidPOSKitID ) "

    ''' <summary>
    ''' Performs a keyed single-row lookup on the caller's connection. Unlike
    ''' GetDataSet(guidPOSKitID), it opens no connection of its own and returns the matching
    ''' clsDrPOSKit directly, or Nothing when no row has that key.
    ''' </summary>
    Friend Shared Function GetDataRow( _
                ByVal scConnection As SqlConnection, _
                ByVal guidPOSKitID As System.Guid _
            ) As clsDbPOSKit.clsDrPOSKit
        Using tlrTracer As New modPerformance.TraceObject()
            Dim dtResult As clsDbPOSKit.clsDrPOSKit = Nothing

            Try
                Dim strSQL As String = "SELECT " & _
                                          "[POSKitID], " & _
                                          "[ProductCode], " & _
                                          "[POSKitDescription], " & _
                                          "[POSKitAltDescription], " & _
                                          "[POSKitStartDate], " & _
                                          "[POSKitEndDate], " & _
                                          "[POSKitDateDependent], " & _
                                          "[POSKitCost], " & _
                                          "[POSKitAllowInterchange], " & _
                                          "[POSKitIsActive], " & _
                                          "[POSKitCreated], " & _
                                          "[POSKitModified], " & _
                                          "[PosKitForeColor], " & _
                                          "[PosKitBackColor], " & _
                                          "[PosKitSortOrder] " & _
                                      "FROM " & _
                                          "[POSKit] " & _
                                      "WHERE " & _
                                          "[POSKitID] = @POSKitID"

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddWithValue("@POSKitID", guidPOSKitID)

                    Using daDataAdaptor As New SqlDataAdapter(cmCommand)
                        Using dtDataTable As New clsDbPOSKit.clsDtPOSKit()
                            daDataAdaptor.Fill(dtDataTable)
                            ' A count of zero means no row has this key, and the method returns
                            ' Nothing. Testing the count first keeps Rows(0) from throwing on an
                            ' empty table.
                            If (dtDataTable.Rows.Count > 0) Then
                                dtResult = CType(dtDataTable.Rows(0), clsDbPOSKit.clsDrPOSKit)
                            End If
                        End Using
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                tlrTracer.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                tlrTracer.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataRow: Error retrieving data from table ""POSKit"": " & ex.Message, ex)

            End Try
            GetDataRow = dtResult

        End Using
    End Function

#End Region

#End Region

#Region " GetDataTable Methods "

#Region " GetDataTable( scConnection ) "

    ''' <summary>
    ''' Returns every row of POSKit in a new clsDtPOSKit, read on the caller's connection in
    ''' whatever order the server produces. An empty POSKit table gives a table with no rows, not
    ''' Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDbPOSKit.clsDtPOSKit
        Using tlrTracer As New modPerformance.TraceObject()
            Dim dtDataTable As clsDbPOSKit.clsDtPOSKit

            Try
                Dim strSQL As String = "SELECT " & _
                                           "[POSKitID], " & _
                                           "[ProductCode], " & _
                                           "[POSKitDescription], " & _
                                           "[POSKitAltDescription], " & _
                                           "[POSKitStartDate], " & _
                                           "[POSKitEndDate], " & _
                                           "[POSKitDateDependent], " & _
                                           "[POSKitCost], " & _
                                           "[POSKitAllowInterchange], " & _
                                           "[POSKitIsActive], " & _
                                           "[POSKitCreated], " & _
                                           "[POSKitModified], " & _
                                           "[PosKitForeColor], " & _
                                           "[PosKitBackColor], " & _
                                           "[PosKitSortOrder] " & _
                                       "FROM " & _
                                           "[POSKit]"

                ' Unlike the dataset methods, no SqlConnection is created or disposed here, so a
                ' connection passed in open is still open on return.
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5

                    Using daDataAdaptor As New SqlDataAdapter(cmCommand)
                        ' The table is created inside the Try, just before Fill, and returned only
                        ' after a successful fill. On failure the caller gets the wrapped
                        ' exception, never a half-filled table.
                        dtDataTable = New clsDbPOSKit.clsDtPOSKit()
                        daDataAdaptor.Fill(dtDataTable)
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                tlrTracer.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                tlrTracer.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & ex.Message, ex)

            End Try
            ' dtDataTable is read only on the success path, the only path that assigns it.
            GetDataTable = dtDataTable

        End Using
    End Function

#End Region

#Region " GetDataTableSort( strOrderBy, scConnection ) "

    ''' <summary>
    ''' Reads the whole table on the caller's connection, sorted by strOrderBy. Here strOrderBy
    ''' comes before the connection in the parameter list, and the same order is kept by the
    ''' overload below, where the ParamArray must come last.
    ''' </summary>
    Friend Shared Function GetDataTableSort( _
                ByVal strOrderBy As String, _
                ByVal scConnection As SqlConnection _
            ) As clsDbPOSKit.clsDtPOSKit
        Using tlrTracer As New modPerformance.TraceObject()
            Dim dtDataTable As clsDbPOSKit.clsDtPOSKit

            Try
                ' Applies the same g_strOrderByListPattern check as GetDataSetSort before any SQL
                ' is built, so a rejected expression never reaches the server. The general Catch
                ' wraps the ArgumentException.
                If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                End If

                ' ORDER BY follows "[POSKit] " directly. For strOrderBy = "ProductCode,
                ' [PosKitSortOrder] DESC", the statement ends "FROM [POSKit] ORDER BY ProductCode,
                ' [PosKitSortOrder] DESC".
                Dim strSQL As String = "SELECT " & _
                                           "[POSKitID], " & _
                                           "[ProductCode], " & _
                                           "[POSKitDescription], " & _
                                           "[POSKitAltDescription], " & _
                                           "[POSKitStartDate], " & _
                                           "[POSKitEndDate], " & _
                                           "[POSKitDateDependent], " & _
                                           "[POSKitCost], " & _
                                           "[POSKitAllowInterchange], " & _
                                           "[POSKitIsActive], " & _
                                           "[POSKitCreated], " & _
                                           "[POSKitModified], " & _
                                           "[PosKitForeColor], " & _
                                           "[PosKitBackColor], " & _
                                           "[PosKitSortOrder] " & _
                                       "FROM " & _
                                           "[POSKit] " & _
                                       "ORDER BY " & strOrderBy

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5

                    Using daDataAdaptor As New SqlDataAdapter(cmCommand)
                        dtDataTable = New clsDbPOSKit.clsDtPOSKit()
                        daDataAdaptor.Fill(dtDataTable)
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                tlrTracer.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                tlrTracer.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & ex.Message, ex)

            End Try
            GetDataTableSort = dtDataTable

        End Using
    End Function

#End Region

#Region " GetDataTable( scConnection, aspParams ) "

    ''' <summary>
    ''' Returns all rows that pass the equality filter in a new clsDtPOSKit: each parameter name
    ''' without its "@" names a POSKit column, and the conditions are ANDed. With no parameters it
    ''' returns the same rows as GetDataTable(scConnection).
    ''' </summary>
    Friend Shared Function GetDataTable( _
                ByVal scConnection As SqlConnection, _
                ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDbPOSKit.clsDtPOSKit
        Using tlrTracer As New modPerformance.TraceObject()
            Dim dtDataTable As clsDbPOSKit.clsDtPOSKit

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstClauses As New List(Of String)()

                strSQL = "SELECT " & _
                             "[POSKitID], " & _
                             "[ProductCode], " & _
                             "[POSKitDescription], " & _
                             "[POSKitAltDescription], " & _
                             "[POSKitStartDate], " & _
                             "[POSKitEndDate], " & _
                             "[POSKitDateDependent], " & _
                             "[POSKitCost], " & _
                             "[POSKitAllowInterchange], " & _
                             "[POSKitIsActive], " & _
                             "[POSKitCreated], " & _
                             "[POSKitModified], " & _
                             "[PosKitForeColor], " & _
                             "[PosKitBackColor], " & _
                             "[PosKitSortOrder] " & _
                         "FROM " & _
                             "[POSKit]"

                ' Each name is checked as the loop reaches it, so a bad name anywhere in the array
                ' stops the call before any query runs, even though clauses for earlier parameters
                ' were already built.
                For Each spParam In aspParams

                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

                Next
                If (lstClauses.Count > 0) Then
                    strSQL &= " WHERE " & Join(lstClauses.ToArray(), " AND ")
                End If

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daDataAdaptor As New SqlDataAdapter(cmCommand)
                        dtDataTable = New clsDbPOSKit.clsDtPOSKit()
                        daDataAdaptor.Fill(dtDataTable)
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                tlrTracer.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                tlrTracer.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & ex.Message, ex)

            End Try
            GetDataTable = dtDataTable

        End Using
    End Function

#End Region

#Region " GetDataTableSort( strOrderBy, scConnection, aspParams ) "

    ''' <summary>
    ''' Combines the equality filter of GetDataTable(scConnection, aspParams) with a checked ORDER
    ''' BY, returning all matching rows in the requested order on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataTableSort( _
                ByVal strOrderBy As String, _
                ByVal scConnection As SqlConnection, _
                ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDbPOSKit.clsDtPOSKit
        Using tlrTracer As New modPerformance.TraceObject()
            Dim dtDataTable As clsDbPOSKit.clsDtPOSKit

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstClauses As New List(Of String)()

                strSQL = "SELECT " & _
                             "[POSKitID], " & _
                             "[ProductCode], " & _
                             "[POSKitDescription], " & _
                             "[POSKitAltDescription], " & _
                             "[POSKitStartDate], " & _
                             "[POSKitEndDate], " & _
                             "[POSKitDateDependent], " & _
                             "[POSKitCost], " & _
                             "[POSKitAllowInterchange], " & _
                             "[POSKitIsActive], " & _
                             "[POSKitCreated], " & _
                             "[POSKitModified], " & _
                             "[PosKitForeColor], " & _
                             "[PosKitBackColor], " & _
                             "[PosKitSortOrder] " & _
                         "FROM " & _
                             "[POSKit]"

                For Each spParam In aspParams

                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

                Next
                ' The WHERE text must be appended before ORDER BY for the statement to parse, so
                ' this step comes first whatever order the checks run in.
                If (lstClauses.Count > 0) Then
                    strSQL &= " WHERE " & Join(lstClauses.ToArray(), " AND ")
                End If
                ' The sort expression is checked only after the parameter names and the WHERE
                ' text, so when both are bad, the bad parameter name is reported first. Either way
                ' nothing has been sent to the server.
                If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                End If
                ' The leading space is needed because the text so far ends without one. With
                ' @POSKitIsActive = True and strOrderBy = "[PosKitSortOrder]", the statement ends
                ' "FROM [POSKit] WHERE [POSKitIsActive] = @POSKitIsActive ORDER BY
                ' [PosKitSortOrder]".
                strSQL &= " ORDER BY " & strOrderBy

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    ' The parameters are attached only after both the WHERE and ORDER BY text are
                    ' complete; the sort expression itself is never a parameter, because it is
                    ' spliced in as text.
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daDataAdaptor As New SqlDataAdapter(cmCommand)
                        dtDataTable = New clsDbPOSKit.clsDtPOSKit()
                        daDataAdaptor.Fill(dtDataTable)
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                tlrTracer.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                tlrTracer.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & ex.Message, ex)

            End Try
            ' This value is set only when Fill completed, as in the other table readers, so a
            ' failed sort or filter never returns a table.
            GetDataTableSort = dtDataTable

        End Using
    End Function

#End Region

#End Region

End Class
