' Reads rows of the PosKit table into the typed clsDsPosKit, clsDtPosKit and clsDrPosKit objects,
' always selecting the same fifteen columns. GetDataSetSort and the two GetRecord overloads, along
' with GetRecordLike, open their own connection from g_strConnectionString and return a filled
' dataset. The GetDataRow, GetDataRowLike, GetDataTable, GetDataTableSort and GetDataTableLike
' overloads run on a connection the caller supplies and return either a whole table or only its
' first row. Filters are a fixed PosKitID or a WHERE clause built from SqlParameter names, and
' sorting text always passes through BuildOrderBy, which checks each column against
' s_astrSortColumns. Every method runs inside a TraceObject, reports a failure through its
' Exception method, rethrows ThreadAbortException unchanged and wraps any other error in an
' ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosKit

#Region " Public Methods "


    ''' <summary>
    ''' Retrieve records from table "PosKit" into a DataSet.
    ''' </summary>
    ''' <param name="strOrderBy">Order By clause.</param>
    ''' <returns>A DataSet.</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidPosKitID As Guid) As clsDsPosKit
        ' The TraceObject scope encloses the whole body, including the Return, so it is disposed
        ' only after the result has been computed or an exception has left the method.
        Using objPerformance As New TraceObject
            ' Assigned only inside the Try. Both Catch blocks rethrow, so the Return below is
            ' reached only after Fill has succeeded.
            Dim dsPosKit As clsDsPosKit

            Try
                Dim strSQL As String
                ' BuildOrderBy produces the ORDER BY text, so the caller's strOrderBy is never
                ' placed in the SQL as given. For example, "productcode desc" is emitted as
                ' "[ProductCode] DESC". An invalid sort string throws inside this Try before any
                ' connection is opened.
                strSQL = "SELECT [PosKitID], " & _
                                "[ProductCode], " & _
                                "[PosKitDescription], " & _
                                "[PosKitAltDescription], " & _
                                "[PosKitStartDate], " & _
                                "[PosKitEndDate], " & _
                                "[PosKitDateDependent], " & _
                                "[PosKitCost], " & _
                                "[PosKitAllowInterchange], " & _
                                "[PosKitIsActive], " & _
                                "[PosKitCreated], " & _
                                "[PosKitModified], " & _
                                "[PosKitForeColor], " & _
                                "[PosKitBackColor], " & _
                                "[PosKitSortOrder] " & _
                        "FROM [PosKit] " & _
                        "WHERE [PosKitID] = @PosKitID " & _
                        "ORDER BY " & BuildOrderBy(strOrderBy)

                ' Opens a private connection built from the global connection string. The Using
                ' block disposes it even when Open or Fill throws.
                Using cnGalneVan As New SqlConnection(g_strConnectionString)
                    cnGalneVan.Open()
                    Using cmdSelect As New SqlCommand(strSQL, cnGalneVan)
                        ' 60 seconds, twice the 30-second default of SqlCommand. The same value is
                        ' repeated in every method of this class.
                        cmdSelect.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Guid, so the parameter is sent
                        ' as a uniqueidentifier and matched with equality.
                        cmdSelect.Parameters.AddWithValue("@PosKitID", guidPosKitID)
                        Using daPosKit As New SqlDataAdapter(cmdSelect)
                            dsPosKit = New clsDsPosKit
                            ' Fills the table named "PosKit" inside the typed dataset. When no row
                            ' matches, the table is left empty and a dataset, not Nothing, is
                            ' still returned.
                            daPosKit.Fill(dsPosKit, "PosKit")
                        End Using
                    End Using
                    ' Closes the connection explicitly before End Using disposes it. Either step
                    ' alone would release the connection.
                    cnGalneVan.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' This clause must stay before the general Exception clause, because that clause
                ' would also match a thread abort. The bare Throw passes the abort on with its
                ' original type and stack instead of wrapping it.
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                ' Any other failure, including an ApplicationException raised by BuildOrderBy, is
                ' wrapped again with the table name prefixed to its message. The original
                ' exception is kept as InnerException. For example, a bad column name surfaces as
                ' "...table "PosKit": Invalid Order By column: Foo".
                Throw New ApplicationException("clsDbPosKit.GetDataSet: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try

            Return dsPosKit
        End Using
    End Function


    ''' <summary>
    ''' Retrieve records from table "PosKit" into a DataSet.
    ''' </summary>
    ''' <returns>A DataSet.</returns>
    Friend Shared Function GetRecord(ByVal guidPosKitID As Guid) As clsDsPosKit
        ' Same flow as GetDataSetSort but with no ORDER BY, so the order of the returned rows is
        ' whatever the server produces.
        Using objPerformance As New TraceObject
            Dim dsPosKit As clsDsPosKit

            Try
                Dim strSQL As String
                ' Equality on PosKitID is the only filter. An ID that is not in the table yields
                ' an empty "PosKit" table rather than an error.
                strSQL = "SELECT [PosKitID], " & _
                                "[ProductCode], " & _
                                "[PosKitDescription], " & _
                                "[PosKitAltDescription], " & _
                                "[PosKitStartDate], " & _
                                "[PosKitEndDate], " & _
                                "[PosKitDateDependent], " & _
                                "[PosKitCost], " & _
                                "[PosKitAllowInterchange], " & _
                                "[PosKitIsActive], " & _
                                "[PosKitCreated], " & _
                                "[PosKitModified], " & _
                                "[PosKitForeColor], " & _
                                "[PosKitBackColor], " & _
                                "[PosKitSortOrder] " & _
                        "FROM [PosKit] " & _
                        "WHERE [PosKitID] = @PosKitID"

                ' Uses its own connection, unlike GetDataRow(scConnection, guidPosKitID), which
                ' runs the same query on the caller's connection and returns only the first row.
                Using cnGalneVan As New SqlConnection(g_strConnectionString)
                    cnGalneVan.Open()
                    Using cmdSelect As New SqlCommand(strSQL, cnGalneVan)
                        cmdSelect.CommandTimeout = 60
                        cmdSelect.Parameters.AddWithValue("@PosKitID", guidPosKitID)
                        Using daPosKit As New SqlDataAdapter(cmdSelect)
                            dsPosKit = New clsDsPosKit
                            ' Callers decide between found and not found by checking the row count
                            ' of the dataset's "PosKit" table. The return value itself is never
                            ' Nothing.
                            daPosKit.Fill(dsPosKit, "PosKit")
                        End Using
                    End Using
                    cnGalneVan.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                ' A thread abort is passed on untouched, so only ordinary failures are converted
                ' to ApplicationException below.
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.GetRecord: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try

            Return dsPosKit
        End Using
    End Function

    ''' <summary>
    ''' Retrieve records from table "PosKit" into a DataSet.
    ''' </summary>
    ''' <returns>A DataSet.</returns>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKit
        ' Builds the WHERE clause from the parameters themselves: each parameter name, without its
        ' '@', is used as a column name. This lets callers filter on any combination of columns
        ' without a separate method for each.
        Using objPerformance As New TraceObject
            Dim dsPosKit As clsDsPosKit

            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                ' Holds one condition per parameter. The conditions are later joined with AND, so
                ' a row must satisfy all of them.
                Dim lsWhere As New List(Of String)

                strSQL = "SELECT [PosKitID], " & _
                                "[ProductCode], " & _
                                "[PosKitDescription], " & _
                                "[PosKitAltDescription], " & _
                                "[PosKitStartDate], " & _
                                "[PosKitEndDate], " & _
                                "[PosKitDateDependent], " & _
                                "[PosKitCost], " & _
                                "[PosKitAllowInterchange], " & _
                                "[PosKitIsActive], " & _
                                "[PosKitCreated], " & _
                                "[PosKitModified], " & _
                                "[PosKitForeColor], " & _
                                "[PosKitBackColor], " & _
                                "[PosKitSortOrder] " & _
                        "FROM [PosKit]"

                ' The parameter name serves both as the SQL placeholder and as the column name, so
                ' it must equal a PosKit column exactly, apart from the leading '@'.
                For Each aspParam In aspParams
                    ' The '@' is required because the name is written into the SQL as the
                    ' placeholder. A name such as "ProductCode" throws here, before any connection
                    ' is opened, and is then wrapped by the Catch below.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Trim('@'c) strips every '@' at either end of the name. For example,
                    ' "@ProductCode" becomes the condition "[ProductCode] = @ProductCode".
                    lsWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                ' Calling with no parameters leaves lsWhere empty, so no WHERE is added and the
                ' whole table is returned.
                If lsWhere.Count > 0 Then
                    ' For example, @ProductCode and @PosKitIsActive produce " WHERE [ProductCode]
                    ' = @ProductCode AND [PosKitIsActive] = @PosKitIsActive".
                    strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")
                End If

                Using cnGalneVan As New SqlConnection(g_strConnectionString)
                    cnGalneVan.Open()
                    Using cmdSelect As New SqlCommand(strSQL, cnGalneVan)
                        cmdSelect.CommandTimeout = 60
                        ' Attaches the caller's SqlParameter objects themselves, so the values and
                        ' types the caller set on them are what the server receives.
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using daPosKit As New SqlDataAdapter(cmdSelect)
                            dsPosKit = New clsDsPosKit
                            daPosKit.Fill(dsPosKit, "PosKit")
                        End Using
                    End Using
                    cnGalneVan.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                ' The wrapped message and the original InnerException reach the caller. Validation
                ' errors from the loop above are wrapped the same way.
                Throw New ApplicationException("clsDbPosKit.GetRecord: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try

            Return dsPosKit
        End Using
    End Function

    ''' <summary>
    ''' Retrieve records from table "PosKit" into a DataSet.
    ''' </summary>
    ''' <returns>A DataSet.</returns>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKit
        ' Differs from GetRecord(ParamArray) only in how string-valued parameters are compared:
        ' with LIKE instead of equality.
        Using objPerformance As New TraceObject
            Dim dsPosKit As clsDsPosKit

            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lsWhere As New List(Of String)

                strSQL = "SELECT [PosKitID], " & _
                                "[ProductCode], " & _
                                "[PosKitDescription], " & _
                                "[PosKitAltDescription], " & _
                                "[PosKitStartDate], " & _
                                "[PosKitEndDate], " & _
                                "[PosKitDateDependent], " & _
                                "[PosKitCost], " & _
                                "[PosKitAllowInterchange], " & _
                                "[PosKitIsActive], " & _
                                "[PosKitCreated], " & _
                                "[PosKitModified], " & _
                                "[PosKitForeColor], " & _
                                "[PosKitBackColor], " & _
                                "[PosKitSortOrder] " & _
                        "FROM [PosKit]"

                ' Every parameter is still checked for a leading '@' before its condition is
                ' built.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType. Only a .NET String selects LIKE, and no wildcards are added here,
                    ' so the caller writes them into the value. For example, "%kit%" on
                    ' @PosKitDescription gives "[PosKitDescription] LIKE @PosKitDescription".
                    If TypeOf aspParam.Value Is String Then
                        lsWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        ' A Guid, Boolean, Date or number, and a Value of Nothing or DBNull, all
                        ' fall through to equality.
                        lsWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If lsWhere.Count > 0 Then
                    ' Mixed example: a string @ProductCode together with a Boolean @PosKitIsActive
                    ' gives "WHERE [ProductCode] LIKE @ProductCode AND [PosKitIsActive] =
                    ' @PosKitIsActive".
                    strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")
                End If

                Using cnGalneVan As New SqlConnection(g_strConnectionString)
                    cnGalneVan.Open()
                    Using cmdSelect As New SqlCommand(strSQL, cnGalneVan)
                        cmdSelect.CommandTimeout = 60
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using daPosKit As New SqlDataAdapter(cmdSelect)
                            dsPosKit = New clsDsPosKit
                            ' As in the other dataset methods, no match leaves an empty "PosKit"
                            ' table in the returned dataset.
                            daPosKit.Fill(dsPosKit, "PosKit")
                        End Using
                    End Using
                    cnGalneVan.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                ' Failures are reported and wrapped exactly as in GetRecord.
                Throw New ApplicationException("clsDbPosKit.GetRecord: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try

            Return dsPosKit
        End Using
    End Function

    ''' <summary>
    ''' Retrieve records from table "PosKit" into a DataRow.
    ''' </summary>
    ''' <returns>A DataRow.</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPosKit
        ' Returns a single row read on a connection the caller owns. This method never opens,
        ' closes or disposes that connection.
        Using objPerformance As New TraceObject
            ' Starts as Nothing and stays Nothing when the query returns no rows, which is how
            ' callers detect an empty result.
            Dim drRecord As clsDrPosKit = Nothing

            Try
                Dim strSQL As String
                strSQL = "SELECT [PosKitID], " & _
                                "[ProductCode], " & _
                                "[PosKitDescription], " & _
                                "[PosKitAltDescription], " & _
                                "[PosKitStartDate], " & _
                                "[PosKitEndDate], " & _
                                "[PosKitDateDependent], " & _
                                "[PosKitCost], " & _
                                "[PosKitAllowInterchange], " & _
                                "[PosKitIsActive], " & _
                                "[PosKitCreated], " & _
                                "[PosKitModified], " & _
                                "[PosKitForeColor], " & _
                                "[PosKitBackColor], " & _
                                "[PosKitSortOrder] " & _
                        "FROM [PosKit]"

                ' SqlDataAdapter.Fill opens a closed connection and closes it again afterwards,
                ' but leaves an already open connection open. The caller may therefore pass either
                ' state, and it gets the same state back.
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    Using daPosKit As New SqlDataAdapter(cmdSelect)
                        ' The table exists only for this call and is disposed at End Using. The
                        ' first row is taken from it before that happens.
                        Using dtPosKit As New clsDtPosKit
                            ' Loads every row of PosKit, even though only the first one is kept.
                            daPosKit.Fill(dtPosKit)
                            ' Without an ORDER BY the server does not fix which row comes first,
                            ' so with several rows the one returned is not determined by this
                            ' query.
                            If dtPosKit.Rows.Count > 0 Then
                                drRecord = dtPosKit.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                ' The thread-abort path and this wrapping path both run objPerformance.Exception
                ' before leaving the method.
                Throw New ApplicationException("clsDbPosKit.GetDataRow: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try

            Return drRecord
        End Using
    End Function

    ''' <summary>
    ''' Retrieve records from table "PosKit" into a DataRow.
    ''' </summary>
    ''' <returns>A DataRow.</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosKit
        ' Combines the parameter-driven WHERE clause of GetRecord with the first-row result of
        ' GetDataRow, using the caller's connection.
        Using objPerformance As New TraceObject
            Dim drRecord As clsDrPosKit = Nothing

            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                ' Collects the equality conditions that are joined with AND below.
                Dim lsWhere As New List(Of String)

                strSQL = "SELECT [PosKitID], " & _
                                "[ProductCode], " & _
                                "[PosKitDescription], " & _
                                "[PosKitAltDescription], " & _
                                "[PosKitStartDate], " & _
                                "[PosKitEndDate], " & _
                                "[PosKitDateDependent], " & _
                                "[PosKitCost], " & _
                                "[PosKitAllowInterchange], " & _
                                "[PosKitIsActive], " & _
                                "[PosKitCreated], " & _
                                "[PosKitModified], " & _
                                "[PosKitForeColor], " & _
                                "[PosKitBackColor], " & _
                                "[PosKitSortOrder] " & _
                        "FROM [PosKit]"

                ' Each parameter must be named after a PosKit column and carry a leading '@'. A
                ' name without it aborts the call before any SQL runs.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' For example, "@PosKitID" gives "[PosKitID] = @PosKitID".
                    lsWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                If lsWhere.Count > 0 Then
                    ' With an empty ParamArray there is no WHERE, and the result is the first row
                    ' of the whole table.
                    strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' The caller's parameters supply the values for the placeholders written into
                    ' the WHERE clause above.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daPosKit As New SqlDataAdapter(cmdSelect)
                        Using dtPosKit As New clsDtPosKit
                            daPosKit.Fill(dtPosKit)
                            ' When the conditions match several rows, only the first is returned
                            ' and the rest are dropped without notice.
                            If dtPosKit.Rows.Count > 0 Then
                                drRecord = dtPosKit.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                ' The row is not returned on failure. The caller receives the wrapped exception
                ' instead.
                Throw New ApplicationException("clsDbPosKit.GetDataRow: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try

            Return drRecord
        End Using
    End Function

    ''' <summary>
    ''' Retrieve records from table "PosKit" into a DataRow.
    ''' </summary>
    ''' <returns>A DataRow.</returns>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosKit
        ' First-row counterpart of GetDataTableLike: string values are matched with LIKE and all
        ' other values with equality.
        Using objPerformance As New TraceObject
            Dim drRecord As clsDrPosKit = Nothing

            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lsWhere As New List(Of String)

                strSQL = "SELECT [PosKitID], " & _
                                "[ProductCode], " & _
                                "[PosKitDescription], " & _
                                "[PosKitAltDescription], " & _
                                "[PosKitStartDate], " & _
                                "[PosKitEndDate], " & _
                                "[PosKitDateDependent], " & _
                                "[PosKitCost], " & _
                                "[PosKitAllowInterchange], " & _
                                "[PosKitIsActive], " & _
                                "[PosKitCreated], " & _
                                "[PosKitModified], " & _
                                "[PosKitForeColor], " & _
                                "[PosKitBackColor], " & _
                                "[PosKitSortOrder] " & _
                        "FROM [PosKit]"

                ' Checks each parameter name and turns it into one condition, as in the other
                ' parameter-driven methods.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' A String Value selects LIKE, so the caller controls the pattern with % and _
                    ' in the value. Any other Value type uses equality.
                    If TypeOf aspParam.Value Is String Then
                        lsWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lsWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If lsWhere.Count > 0 Then
                    ' Conditions are joined with AND, so a string pattern and an exact value must
                    ' both match.
                    strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' The parameters are added after the SQL text is complete. Their names must
                    ' equal the placeholders written above.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daPosKit As New SqlDataAdapter(cmdSelect)
                        Using dtPosKit As New clsDtPosKit
                            daPosKit.Fill(dtPosKit)
                            If dtPosKit.Rows.Count > 0 Then
                                ' Only the first matching row is kept. A pattern matching many
                                ' rows still returns a single row.
                                drRecord = dtPosKit.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.GetDataRow: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try

            Return drRecord
        End Using
    End Function

    ''' <summary>
    ''' Retrieve records from table "PosKit" into a Row.
    ''' </summary>
    ''' <returns>A Row.</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal guidPosKitID As Guid) As clsDrPosKit
        ' Single-row lookup by PosKitID on the caller's connection. GetRecord(guidPosKitID) is the
        ' version that opens its own connection and returns a dataset.
        Using objPerformance As New TraceObject
            Dim drRecord As clsDrPosKit = Nothing

            Try
                Dim strSQL As String
                ' Equality on PosKitID is the only filter, so the first row returned is a row
                ' carrying that ID.
                strSQL = "SELECT [PosKitID], " & _
                                "[ProductCode], " & _
                                "[PosKitDescription], " & _
                                "[PosKitAltDescription], " & _
                                "[PosKitStartDate], " & _
                                "[PosKitEndDate], " & _
                                "[PosKitDateDependent], " & _
                                "[PosKitCost], " & _
                                "[PosKitAllowInterchange], " & _
                                "[PosKitIsActive], " & _
                                "[PosKitCreated], " & _
                                "[PosKitModified], " & _
                                "[PosKitForeColor], " & _
                                "[PosKitBackColor], " & _
                                "[PosKitSortOrder] " & _
                        "FROM [PosKit] " & _
                        "WHERE [PosKitID] = @PosKitID"

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' The Guid becomes a uniqueidentifier parameter, so no string formatting of
                    ' the ID takes place.
                    cmdSelect.Parameters.AddWithValue("@PosKitID", guidPosKitID)
                    Using daPosKit As New SqlDataAdapter(cmdSelect)
                        Using dtPosKit As New clsDtPosKit
                            daPosKit.Fill(dtPosKit)
                            ' Returns Nothing when the ID is not present. Callers must test for
                            ' Nothing before reading fields.
                            If dtPosKit.Rows.Count > 0 Then
                                drRecord = dtPosKit.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.GetDataRow: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try

            Return drRecord
        End Using
    End Function

    ''' <summary>
    ''' Retrieve records from table "PosKit" into a DataTable.
    ''' </summary>
    ''' <returns>A DataTable.</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPosKit
        ' Returns every PosKit row as a typed table, read on the caller's connection.
        Using objPerformance As New TraceObject
            Dim dtPosKit As clsDtPosKit

            Try
                Dim strSQL As String
                strSQL = "SELECT [PosKitID], " & _
                                "[ProductCode], " & _
                                "[PosKitDescription], " & _
                                "[PosKitAltDescription], " & _
                                "[PosKitStartDate], " & _
                                "[PosKitEndDate], " & _
                                "[PosKitDateDependent], " & _
                                "[PosKitCost], " & _
                                "[PosKitAllowInterchange], " & _
                                "[PosKitIsActive], " & _
                                "[PosKitCreated], " & _
                                "[PosKitModified], " & _
                                "[PosKitForeColor], " & _
                                "[PosKitBackColor], " & _
                                "[PosKitSortOrder] " & _
                        "FROM [PosKit]"

                ' No WHERE and no ORDER BY, so the row order is left to the server.
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    Using daPosKit As New SqlDataAdapter(cmdSelect)
                        ' Unlike the GetDataRow methods, the table is not in a Using block,
                        ' because it is handed to the caller, who then owns and disposes it.
                        dtPosKit = New clsDtPosKit
                        ' An empty PosKit table produces an empty clsDtPosKit, not Nothing.
                        daPosKit.Fill(dtPosKit)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try

            Return dtPosKit
        End Using
    End Function

    ''' <summary>
    ''' Retrieve records from table "PosKit" into a DataTable.
    ''' </summary>
    ''' <param name="strOrderBy">Order By clause.</param>
    ''' <returns>A DataTable.</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtPosKit
        ' Same as GetDataTable(scConnection) with a validated sort added. An invalid strOrderBy
        ' fails before anything is sent to the server.
        Using objPerformance As New TraceObject
            Dim dtPosKit As clsDtPosKit

            Try
                Dim strSQL As String
                ' BuildOrderBy rejects unknown columns and directions with ApplicationException.
                ' That exception is raised inside this Try and wrapped by the Catch below.
                strSQL = "SELECT [PosKitID], " & _
                                "[ProductCode], " & _
                                "[PosKitDescription], " & _
                                "[PosKitAltDescription], " & _
                                "[PosKitStartDate], " & _
                                "[PosKitEndDate], " & _
                                "[PosKitDateDependent], " & _
                                "[PosKitCost], " & _
                                "[PosKitAllowInterchange], " & _
                                "[PosKitIsActive], " & _
                                "[PosKitCreated], " & _
                                "[PosKitModified], " & _
                                "[PosKitForeColor], " & _
                                "[PosKitBackColor], " & _
                                "[PosKitSortOrder] " & _
                        "FROM [PosKit] " & _
                        "ORDER BY " & BuildOrderBy(strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    Using daPosKit As New SqlDataAdapter(cmdSelect)
                        dtPosKit = New clsDtPosKit
                        ' Rows arrive in the validated order and keep that order in the table.
                        daPosKit.Fill(dtPosKit)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try

            Return dtPosKit
        End Using
    End Function

    ''' <summary>
    ''' Retrieve records from table "PosKit" into a DataTable.
    ''' </summary>
    ''' <returns>A DataTable.</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosKit
        ' Returns every row matching all the parameter conditions, compared by equality, on the
        ' caller's connection.
        Using objPerformance As New TraceObject
            Dim dtPosKit As clsDtPosKit

            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lsWhere As New List(Of String)

                strSQL = "SELECT [PosKitID], " & _
                                "[ProductCode], " & _
                                "[PosKitDescription], " & _
                                "[PosKitAltDescription], " & _
                                "[PosKitStartDate], " & _
                                "[PosKitEndDate], " & _
                                "[PosKitDateDependent], " & _
                                "[PosKitCost], " & _
                                "[PosKitAllowInterchange], " & _
                                "[PosKitIsActive], " & _
                                "[PosKitCreated], " & _
                                "[PosKitModified], " & _
                                "[PosKitForeColor], " & _
                                "[PosKitBackColor], " & _
                                "[PosKitSortOrder] " & _
                        "FROM [PosKit]"

                ' A parameter without a leading '@' stops the loop and the call before the command
                ' is created.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Each parameter name, with the '@' trimmed, becomes a bracketed column
                    ' compared with equality to its own placeholder.
                    lsWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                If lsWhere.Count > 0 Then
                    ' With no parameters this is the same query as GetDataTable(scConnection).
                    strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' The caller's SqlParameter objects carry the values that the placeholders
                    ' above refer to.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daPosKit As New SqlDataAdapter(cmdSelect)
                        dtPosKit = New clsDtPosKit
                        daPosKit.Fill(dtPosKit)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try

            Return dtPosKit
        End Using
    End Function

    ''' <summary>
    ''' Retrieve records from table "PosKit" into a DataTable.
    ''' </summary>
    ''' <returns>A DataTable.</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String,
            ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosKit
        ' Combines the parameter-driven WHERE clause with the validated ORDER BY.
        Using objPerformance As New TraceObject
            Dim dtPosKit As clsDtPosKit

            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lsWhere As New List(Of String)

                strSQL = "SELECT [PosKitID], " & _
                                "[ProductCode], " & _
                                "[PosKitDescription], " & _
                                "[PosKitAltDescription], " & _
                                "[PosKitStartDate], " & _
                                "[PosKitEndDate], " & _
                                "[PosKitDateDependent], " & _
                                "[PosKitCost], " & _
                                "[PosKitAllowInterchange], " & _
                                "[PosKitIsActive], " & _
                                "[PosKitCreated], " & _
                                "[PosKitModified], " & _
                                "[PosKitForeColor], " & _
                                "[PosKitBackColor], " & _
                                "[PosKitSortOrder] " & _
                        "FROM [PosKit]"

                ' Builds the conditions exactly as GetDataTable(scConnection, aspParams) does.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    lsWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                If lsWhere.Count > 0 Then
                    ' The WHERE must be appended before the ORDER BY, as SQL syntax requires. This
                    ' is why the ORDER BY is added on the next line rather than in the initial
                    ' string.
                    strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")
                End If
                ' Example: @ProductCode with "poskitsortorder desc" gives "... FROM [PosKit] WHERE
                ' [ProductCode] = @ProductCode ORDER BY [PosKitSortOrder] DESC".
                strSQL &= " ORDER BY " & BuildOrderBy(strOrderBy)
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' The parameters are added after the full SQL text has been assembled.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daPosKit As New SqlDataAdapter(cmdSelect)
                        dtPosKit = New clsDtPosKit
                        daPosKit.Fill(dtPosKit)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try

            Return dtPosKit
        End Using
    End Function

    ''' <summary>
    ''' Retrieve records from table "PosKit" into a DataTable.
    ''' </summary>
    ''' <returns>A DataTable.</returns>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosKit
        ' Table counterpart of GetDataRowLike: it returns every matching row instead of only the
        ' first.
        Using objPerformance As New TraceObject
            Dim dtPosKit As clsDtPosKit

            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lsWhere As New List(Of String)

                strSQL = "SELECT [PosKitID], " & _
                                "[ProductCode], " & _
                                "[PosKitDescription], " & _
                                "[PosKitAltDescription], " & _
                                "[PosKitStartDate], " & _
                                "[PosKitEndDate], " & _
                                "[PosKitDateDependent], " & _
                                "[PosKitCost], " & _
                                "[PosKitAllowInterchange], " & _
                                "[PosKitIsActive], " & _
                                "[PosKitCreated], " & _
                                "[PosKitModified], " & _
                                "[PosKitForeColor], " & _
                                "[PosKitBackColor], " & _
                                "[PosKitSortOrder] " & _
                        "FROM [PosKit]"

                ' Each parameter yields one condition, and its operator depends on the type of its
                ' Value.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' String values become LIKE patterns, so "A%" on @ProductCode matches every
                    ' product code that starts with "A".
                    If TypeOf aspParam.Value Is String Then
                        lsWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        ' Non-string values, including Nothing and DBNull, use equality.
                        lsWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If lsWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daPosKit As New SqlDataAdapter(cmdSelect)
                        dtPosKit = New clsDtPosKit
                        ' An empty result gives an empty table, not Nothing.
                        daPosKit.Fill(dtPosKit)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try

            Return dtPosKit
        End Using
    End Function

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Whitelist for BuildOrderBy, holding the same fifteen names as every SELECT list above. The
    ''' spelling stored here is the one written into the SQL. A column added to the SELECT lists can
    ''' be sorted on only after it is added here.
    ''' </summary>
    Private Shared ReadOnly s_astrSortColumns As String() = {"PosKitID", "ProductCode", "PosKitDescription",
        "PosKitAltDescription", "PosKitStartDate", "PosKitEndDate", "PosKitDateDependent", "PosKitCost",
        "PosKitAllowInterchange", "PosKitIsActive", "PosKitCreated", "PosKitModified", "PosKitForeColor",
        "PosKitBackColor", "PosKitSortOrder"}

    ''' <summary>
    ''' Builds an Order By clause from a list of table columns, each optionally followed by ASC or DESC.
    ''' </summary>
    Private Shared Function BuildOrderBy(ByVal strOrderBy As String) As String
        ' Collects the validated sort entries in the order the caller gave them.
        Dim lsItems As New List(Of String)
        ' Splits on commas. An empty string yields one empty item, which is rejected below. A
        ' Nothing argument throws when Split is called, and callers wrap that failure like any
        ' other.
        For Each strItem As String In strOrderBy.Split(","c)
            ' Splits on spaces, tabs and line breaks with empty entries removed, so "  ProductCode
            ' DESC " becomes {"ProductCode", "DESC"}.
            Dim astrParts As String() = strItem.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            ' Zero parts, as in an empty item from "a,,b" or a trailing comma, is rejected. So is
            ' any item with more than two words, such as "PosKitCost DESC X".
            If astrParts.Length < 1 OrElse astrParts.Length > 2 Then
                Throw New ApplicationException("Invalid Order By clause: " & strOrderBy)
            End If
            ' Trims every bracket at either end, so "[PosKitCost]" becomes "PosKitCost". A
            ' qualified name such as "PosKit.PosKitCost" keeps its dot and fails the lookup.
            Dim strColumn As String = astrParts(0).Trim("["c, "]"c)
            ' The comparison is ordinal and case-insensitive. Array.Find returns Nothing when no
            ' whitelisted name matches.
            Dim strMatch As String = Array.Find(s_astrSortColumns, Function(s) String.Equals(s, strColumn, StringComparison.OrdinalIgnoreCase))
            If strMatch Is Nothing Then
                Throw New ApplicationException("Invalid Order By column: " & astrParts(0))
            End If
            ' Only the whitelisted spelling is bracketed and emitted, never the caller's text, so
            ' "poskitcost" becomes "[PosKitCost]".
            Dim strEntry As String = "[" & strMatch & "]"
            If astrParts.Length = 2 Then
                ' Upper-casing lets "desc" and "Desc" pass the check, and the upper-case form is
                ' what gets written.
                Dim strDirection As String = astrParts(1).ToUpperInvariant()
                If strDirection <> "ASC" AndAlso strDirection <> "DESC" Then
                    Throw New ApplicationException("Invalid Order By direction: " & astrParts(1))
                End If
                ' When the direction is omitted, the entry is left bare and SQL Server sorts that
                ' column ascending.
                strEntry &= " " & strDirection
            End If
            lsItems.Add(strEntry)
        Next
        ' Example: "poskitsortorder desc, [productcode]" returns "[PosKitSortOrder] DESC,
        ' [ProductCode]".
        Return Join(lsItems.ToArray, ", ")
    End Function

#End Region


End Class
