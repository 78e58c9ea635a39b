' Reads rows of the PAYMENTS table through SqlClient and returns them as a typed clsDsPAYMENTS
' dataset, a clsDtPAYMENTS table, or a single clsDrPAYMENTS row. The dataset-returning methods
' open and close their own connection from g_strConnectionString. The row-returning and
' table-returning methods run on a SqlConnection the caller passes in and never close or dispose
' it. Every method selects the same four columns and runs with a five-second command timeout. Each
' builds its WHERE clause either from a fixed fldPaymentID key or from the names of
' caller-supplied SqlParameters. Failures are reported on a TraceObject: thread aborts are
' rethrown unchanged, and any other error is wrapped in an ApplicationException that names the
' table.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPAYMENTS
    ''' <summary>
    ''' Get data rows from the PAYMENTS table.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, _
                                          lngfldPaymentID As Long) As clsDsPAYMENTS
        ' The TraceObject spans the whole call so that both catch blocks can report the exception
        ' on it before the exception leaves the method.
        Using clsTraceObject As TraceObject = New TraceObject()
            Try
                Dim strSQL As String
                ' Only the sort clause is concatenated, while the key travels as @fldPaymentID.
                ' strOrderBy is inserted verbatim, so it must already be a valid ORDER BY list
                ' such as "[fldPaymentDescription] DESC". An empty string leaves a bare "ORDER
                ' BY", which the server rejects, and that error surfaces as the wrapped
                ' ApplicationException below.
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] " & _
                         "FROM [PAYMENTS] " & _
                         "WHERE [fldPaymentID] = @fldPaymentID " & _
                         "ORDER BY " & strOrderBy

                ' This method owns the connection, unlike the overloads further down that take one
                ' from the caller.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                        ' Five seconds instead of the 30-second default, so a blocked or slow
                        ' query fails quickly with a timeout SqlException.
                        scCommand.CommandTimeout = 5

                        ' AddWithValue infers the SQL type from the Long, so the key is sent as
                        ' bigint.
                        scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            ' The function name acts as the result variable, and each call builds
                            ' a fresh typed dataset.
                            GetDataSetSort = New clsDsPAYMENTS
                            ' Rows land in the dataset's table named "PAYMENTS": only those whose
                            ' fldPaymentID equals the key, in the order strOrderBy gives.
                            sdaAdapter.Fill(GetDataSetSort, "PAYMENTS")

                        End Using 'sdaAdapter
                    End Using 'scCommand
                    ' The connection is closed here on success; on an exception the enclosing
                    ' Using still disposes it.
                    scConnection.Close()
                End Using 'scConnection

            Catch ex As Threading.ThreadAbortException
                ' A thread abort is logged and then rethrown with a bare Throw, which keeps its
                ' stack and leaves it unwrapped.
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                ' Any other failure, whether opening the connection, a SQL error or a timeout, is
                ' logged here. It is then rethrown as an ApplicationException that keeps the
                ' original as its inner exception.
                clsTraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.GetDataSet: " & "Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using 'TraceObject
    End Function 'GetDataSetSort


    ''' <summary>
    ''' Get data rows from the PAYMENTS table.
    ''' </summary>
    Friend Shared Function GetRecord(lngfldPaymentID As Long) As clsDsPAYMENTS
        Using clsTraceObject As TraceObject = New TraceObject()
            Try
                Dim strSQL As String
                ' This is the same query as GetDataSetSort without ORDER BY, so row order is
                ' whatever the server returns.
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] " & _
                         "FROM [PAYMENTS] " & _
                         "WHERE [fldPaymentID] = @fldPaymentID"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' The key is sent as a bigint parameter, never spliced into the SQL text.
                        scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            GetRecord = New clsDsPAYMENTS
                            ' A key with no match yields an empty PAYMENTS table inside the
                            ' dataset, not Nothing.
                            sdaAdapter.Fill(GetRecord, "PAYMENTS")

                        End Using 'sdaAdapter
                    End Using 'scCommand
                    scConnection.Close()
                End Using 'scConnection

            Catch ex As Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                ' The message prefix lets a caller tell which method failed; the inner exception
                ' holds the underlying SqlException.
                Throw New System.ApplicationException("clsDbPAYMENTS.GetRecord: " & "Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using 'TraceObject
    End Function 'GetRecord

    ''' <summary>
    ''' Get data rows from the PAYMENTS table.
    ''' </summary>
    Friend Shared Function GetRecord(ParamArray aspParams() As SqlParameter) As clsDsPAYMENTS
        Using clsTraceObject As TraceObject = New TraceObject()
            Try
                Dim strSQL As String
                ' Holds one condition per parameter; the conditions are later joined with AND.
                Dim lstWhere As New List(Of String)

                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] " & _
                         "FROM [PAYMENTS]"

                ' Each parameter's name doubles as the column name. For example,
                ' "@fldPaymentActive" yields "[fldPaymentActive] = @fldPaymentActive", so names
                ' must match PAYMENTS columns exactly.
                For Each spParam As SqlParameter In aspParams
                    ' This throw sits inside the Try, so the catch below wraps it a second time
                    ' before it reaches the caller.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim("@"c) strips @ from both ends of the name before the name is bracketed
                    ' as a column.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters the WHERE clause is skipped and every row of PAYMENTS comes
                ' back. With "@fldPaymentActive" and "@fldPaymentProcess" the SQL ends "WHERE
                ' [fldPaymentActive] = @fldPaymentActive AND [fldPaymentProcess] =
                ' @fldPaymentProcess".
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' The caller's SqlParameter objects are attached as given, so their values
                        ' and types are what the server compares against.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            GetRecord = New clsDsPAYMENTS
                            ' The typed dataset's PAYMENTS table receives every matching row; no
                            ' ordering is requested.
                            sdaAdapter.Fill(GetRecord, "PAYMENTS")

                        End Using 'sdaAdapter
                    End Using 'scCommand
                    scConnection.Close()
                End Using 'scConnection

            Catch ex As Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.GetRecord: " & "Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using 'TraceObject
    End Function 'GetRecord

    ''' <summary>
    ''' Get data rows from the PAYMENTS table.
    ''' </summary>
    Friend Shared Function GetRecordLike(ParamArray aspParams() As SqlParameter) As clsDsPAYMENTS
        Using clsTraceObject As TraceObject = New TraceObject()
            Try
                Dim strSQL As String
                Dim lstWhere As New List(Of String)

                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] " & _
                         "FROM [PAYMENTS]"

                For Each spParam As SqlParameter In aspParams
                    ' Same name check as in GetRecord; a failure here is also wrapped by the catch
                    ' below.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Only String values switch to LIKE, so a caller wanting a pattern puts the %
                    ' or _ wildcards in the value itself. For example, "@fldPaymentDescription" =
                    ' "Card%" matches descriptions that start with Card. Numbers, booleans and
                    ' other non-string values keep the equality test.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Mixed conditions are combined with AND, so every LIKE and every equality must
                ' hold for a row to be returned.
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            GetRecordLike = New clsDsPAYMENTS
                            ' Dataset filling is identical to GetRecord; only the comparison
                            ' operators differ.
                            sdaAdapter.Fill(GetRecordLike, "PAYMENTS")

                        End Using 'sdaAdapter
                    End Using 'scCommand
                    scConnection.Close()
                End Using 'scConnection

            Catch ex As Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                ' Errors here carry the GetRecord prefix, the same as the equality search.
                Throw New System.ApplicationException("clsDbPAYMENTS.GetRecord: " & "Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using 'TraceObject
    End Function 'GetRecordLike

    ''' <summary>
    ''' Get data row from the PAYMENTS table.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection) As clsDrPAYMENTS
        Using clsTraceObject As TraceObject = New TraceObject()
            ' Preset to Nothing so that when no row is found the caller receives Nothing instead
            ' of a row.
            GetDataRow = Nothing
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] " & _
                         "FROM [PAYMENTS]"

                ' Runs on the caller's connection. SqlDataAdapter.Fill opens it if it is closed
                ' and restores its prior state, and this method neither closes nor disposes it.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        ' A typed clsDtPAYMENTS is filled so that its rows are clsDrPAYMENTS and
                        ' the cast below succeeds.
                        Using dtResults As New clsDtPAYMENTS()
                            sdaAdapter.Fill(dtResults)
                            ' With no WHERE and no ORDER BY, the row returned is simply the first
                            ' one the server sends back.
                            If dtResults.Rows.Count > 0 Then
                                GetDataRow = CType(dtResults.Rows(0), clsDrPAYMENTS)
                            End If
                        End Using 'dtResults

                    End Using 'sdaAdapter
                End Using 'scCommand

            Catch ex As Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.GetDataRow: " & "Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using 'TraceObject
    End Function

    ''' <summary>
    ''' Get data row from the PAYMENTS table.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, _
                                      ParamArray aspParams() As SqlParameter) As clsDrPAYMENTS
        Using clsTraceObject As TraceObject = New TraceObject()
            ' Preset to Nothing so that a search that matches nothing returns Nothing.
            GetDataRow = Nothing
            Try
                Dim strSQL As String
                Dim lstWhere As New List(Of String)

                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] " & _
                         "FROM [PAYMENTS]"

                ' Column names come from the parameter names, as in GetRecord, and a name lacking
                ' @ aborts the call with a wrapped ApplicationException.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With an empty parameter list this degrades to the unfiltered query, and the
                ' first row of the whole table is returned.
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' Parameter values reach the server as parameters, matching the placeholders
                    ' that were just named in the WHERE text.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        Using dtResults As New clsDtPAYMENTS()
                            sdaAdapter.Fill(dtResults)
                            ' When several rows match, only the first is returned; no ORDER BY
                            ' makes that choice predictable.
                            If dtResults.Rows.Count > 0 Then
                                GetDataRow = CType(dtResults.Rows(0), clsDrPAYMENTS)
                            End If
                        End Using 'dtResults

                    End Using 'sdaAdapter
                End Using 'scCommand

            Catch ex As Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.GetDataRow: " & "Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using 'TraceObject
    End Function 'GetDataRow

    ''' <summary>
    ''' Get data row from the PAYMENTS table.
    ''' </summary>
    Friend Shared Function GetDataRowLike(scConnection As SqlConnection, _
                                          ParamArray aspParams() As SqlParameter) As clsDrPAYMENTS
        Using clsTraceObject As TraceObject = New TraceObject()
            ' Preset to Nothing so that an empty result returns Nothing.
            GetDataRowLike = Nothing
            Try
                Dim strSQL As String
                Dim lstWhere As New List(Of String)

                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] " & _
                         "FROM [PAYMENTS]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A String value produces a LIKE test and any other value an equality test,
                    ' exactly as in GetRecordLike.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Conditions are ANDed; with none, every row qualifies and the first one the
                ' server returns is used.
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        Using dtResults As New clsDtPAYMENTS()
                            sdaAdapter.Fill(dtResults)
                            ' Among rows that satisfy all patterns, only the first returned is
                            ' handed back.
                            If dtResults.Rows.Count > 0 Then
                                GetDataRowLike = CType(dtResults.Rows(0), clsDrPAYMENTS)
                            End If
                        End Using 'dtResults

                    End Using 'sdaAdapter
                End Using 'scCommand

            Catch ex As Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                ' Failures carry the GetDataRow prefix, the same as the equality overloads.
                Throw New System.ApplicationException("clsDbPAYMENTS.GetDataRow: " & "Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using 'TraceObject
    End Function 'GetDataRowLike

    ''' <summary>
    ''' Get data row from the PAYMENTS table.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, _
                                      lngfldPaymentID As Long) As clsDrPAYMENTS
        Using clsTraceObject As TraceObject = New TraceObject()
            ' Preset to Nothing so that an unmatched key returns Nothing.
            GetDataRow = Nothing
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] " & _
                         "FROM [PAYMENTS] " & _
                         "WHERE [fldPaymentID] = @fldPaymentID"

                ' Runs on the caller's connection; its open or closed state is left as Fill found
                ' it.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    ' Sent as a bigint parameter, matching the other key-based lookups.
                    scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        Using dtResults As New clsDtPAYMENTS()
                            sdaAdapter.Fill(dtResults)
                            ' Returns the row for the key when it exists; if several rows shared
                            ' the key, only the first would be returned.
                            If dtResults.Rows.Count > 0 Then
                                GetDataRow = CType(dtResults.Rows(0), clsDrPAYMENTS)
                            End If
                        End Using 'dtResults

                    End Using 'sdaAdapter
                End Using 'scCommand

            Catch ex As Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.GetDataRow: " & "Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using 'TraceObject
    End Function 'GetDataRow

    ''' <summary>
    ''' Get data table from the PAYMENTS table.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection) As clsDtPAYMENTS
        ' Unlike GetDataRow, there is no Nothing preset: the result is always a new table unless
        ' an exception is thrown.
        Using clsTraceObject As TraceObject = New TraceObject()
            Try
                Dim strSQL As String
                ' Unfiltered and unordered, so the result holds every PAYMENTS row in server
                ' order.
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] " & _
                         "FROM [PAYMENTS]"

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        GetDataTable = New clsDtPAYMENTS()
                        ' A table with no rows comes back empty rather than Nothing.
                        sdaAdapter.Fill(GetDataTable)

                    End Using 'sdaAdapter
                End Using 'scCommand

            Catch ex As Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.GetDataTable: " & "Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using 'TraceObject
    End Function

    ''' <summary>
    ''' Get data table from the PAYMENTS table.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, _
                                            scConnection As SqlConnection) As clsDtPAYMENTS
        Using clsTraceObject As TraceObject = New TraceObject()
            Try
                Dim strSQL As String
                ' strOrderBy is appended verbatim and must be a complete ORDER BY list, since
                ' nothing else follows it.
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] " & _
                         "FROM [PAYMENTS] " & _
                         "ORDER BY " & strOrderBy

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        ' A new typed table per call, filled with all rows in the requested order.
                        GetDataTableSort = New clsDtPAYMENTS()
                        sdaAdapter.Fill(GetDataTableSort)

                    End Using 'sdaAdapter
                End Using 'scCommand

            Catch ex As Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                ' Failures carry the GetDataTable prefix, the same as the unsorted version.
                Throw New System.ApplicationException("clsDbPAYMENTS.GetDataTable: " & "Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using 'TraceObject
    End Function

    ''' <summary>
    ''' Get data table from the PAYMENTS table.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, _
                                        ParamArray aspParams() As SqlParameter) As clsDtPAYMENTS
        Using clsTraceObject As TraceObject = New TraceObject()
            Try
                Dim strSQL As String
                Dim lstWhere As New List(Of String)

                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] " & _
                         "FROM [PAYMENTS]"

                ' Each parameter contributes "[column] = @column", with the column taken from its
                ' name.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' No parameters means no WHERE, so the call then returns the whole table.
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' The WHERE text only names the parameters; their values travel in this
                    ' collection.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        GetDataTable = New clsDtPAYMENTS()
                        ' Every matching row is loaded, not just the first, and an empty match
                        ' gives an empty table.
                        sdaAdapter.Fill(GetDataTable)

                    End Using 'sdaAdapter
                End Using 'scCommand

            Catch ex As Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.GetDataTable: " & "Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using 'TraceObject
    End Function

    ''' <summary>
    ''' Get data table from the PAYMENTS table.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, _
                                            scConnection As SqlConnection, _
                                            ParamArray aspParams() As SqlParameter) As clsDtPAYMENTS
        Using clsTraceObject As TraceObject = New TraceObject()
            Try
                Dim strSQL As String
                Dim lstWhere As New List(Of String)

                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] " & _
                         "FROM [PAYMENTS]"

                ' Name check and condition building match GetDataTable; only the trailing ORDER BY
                ' differs.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                ' ORDER BY is appended after the optional WHERE because SQL requires it last. With
                ' one parameter and "[fldPaymentDescription]", the query ends "WHERE
                ' [fldPaymentActive] = @fldPaymentActive ORDER BY [fldPaymentDescription]".
                strSQL &= " ORDER BY " & strOrderBy

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        GetDataTableSort = New clsDtPAYMENTS()
                        ' Rows are loaded in the order the server returns them, which the ORDER BY
                        ' clause fixes.
                        sdaAdapter.Fill(GetDataTableSort)

                    End Using 'sdaAdapter
                End Using 'scCommand

            Catch ex As Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.GetDataTable: " & "Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using 'TraceObject
    End Function

    ''' <summary>
    ''' Get data table from the PAYMENTS table.
    ''' </summary>
    Friend Shared Function GetDataTableLike(scConnection As SqlConnection, _
                                            ParamArray aspParams() As SqlParameter) As clsDtPAYMENTS
        Using clsTraceObject As TraceObject = New TraceObject()
            Try
                Dim strSQL As String
                Dim lstWhere As New List(Of String)

                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] " & _
                         "FROM [PAYMENTS]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A String value produces a LIKE test and any other value an equality test.
                    ' The caller supplies any wildcards, and "%" alone matches any non-null value.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Conditions are ANDed; with no parameters the whole table is returned.
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        GetDataTableLike = New clsDtPAYMENTS()
                        ' All rows matching the patterns are returned, whereas GetDataRowLike
                        ' keeps only the first.
                        sdaAdapter.Fill(GetDataTableLike)

                    End Using 'sdaAdapter
                End Using 'scCommand

            Catch ex As Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                ' Failures carry the GetDataTable prefix, the same as the equality search.
                Throw New System.ApplicationException("clsDbPAYMENTS.GetDataTable: " & "Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using 'TraceObject
    End Function

End Class 'clsDbPAYMENTS
