Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbPAYMENTS

#Region "Get Table data"

    Friend Overloads Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPAYMENTS
        ' The trace object spans the whole call and is disposed on every exit path, including when
        ' an exception leaves the method.
        Using poPTO As New TraceObject
            Dim dtReturn As clsDtPAYMENTS
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aastrNewWhere As New List(Of String)
                ' Fill matches result columns to the typed table's columns by name, so every
                ' method here selects this same four-column list.
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                For Each spParam In aspParams
                    ' This check throws inside the Try, so the general Catch below wraps it again.
                    ' The caller then sees an ApplicationException whose message starts with the
                    ' method prefix and ends with this text.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Only a String value switches the comparison to LIKE. Nothing, DBNull and
                    ' every non-string value fall to "=", and under SQL Server's default
                    ' ANSI_NULLS setting "= NULL" matches no rows.
                    If TypeOf spParam.Value Is String Then
                        ' Trim strips '@' from both ends of the name, so "@fldPaymentDescription"
                        ' gives the bracketed column "fldPaymentDescription". The placeholder
                        ' keeps the full name so it lines up with the parameter added to the
                        ' command.
                        aastrNewWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
                    Else
                        aastrNewWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                    End If
                Next
                ' An empty parameter array leaves the list empty, so no WHERE is added and every
                ' row comes back, only sorted.
                If aastrNewWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aastrNewWhere.ToArray, " AND ")
                End If
                ' strOrderBy is appended exactly as given, so it must be a valid ORDER BY list
                ' such as "[fldPaymentDescription] DESC". An empty string leaves a bare ORDER BY,
                ' which fails when run and reaches the caller wrapped.
                strSQL &= " ORDER BY " & strOrderBy
                Using scmdGetRecord As SqlCommand = New SqlCommand(strSQL, scConnection)
                    ' The limit is five seconds. A slower query raises a SqlException, which the
                    ' Catch below wraps.
                    scmdGetRecord.CommandTimeout = 5
                    ' The caller's own SqlParameter objects are attached here, so their names must
                    ' match the placeholders built above. An SqlParameter can belong to only one
                    ' parameter collection, so callers pass fresh objects to each call.
                    scmdGetRecord.Parameters.AddRange(aspParams)

                    ' Fill opens the connection if it is closed and closes it again afterwards. A
                    ' connection that was already open is left open.
                    Using sdaGetRecord As SqlDataAdapter = New SqlDataAdapter(scmdGetRecord)
                        dtReturn = New clsDtPAYMENTS
                        ' When no rows match, the result is an empty table, not Nothing.
                        sdaGetRecord.Fill(dtReturn)
                    End Using
                End Using
            Catch exSQL As Threading.ThreadAbortException
                poPTO.Exception(exSQL)
                Throw
            Catch exError As Exception
                ' Every other failure, including SQL errors, timeouts and the '@' check above, is
                ' handed to the trace object and rethrown as an ApplicationException that keeps
                ' the original as InnerException.
                poPTO.Exception(exError)
                Throw New ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " & exError.Message, exError)
            End Try
            ' Control reaches here only after Fill has completed, so dtReturn is always assigned
            ' when it is returned.
            Return dtReturn
        End Using
    End Function


    ''' <summary>
    ''' Fills a typed table with the rows whose fldPaymentID equals the given value. An ID that does
    ''' not exist gives an empty table.
    ''' </summary>
    Friend Overloads Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal lngfldPaymentID As Long) As clsDtPAYMENTS
        Using poPTO As New TraceObject
            Dim dtReturn As clsDtPAYMENTS
            Try
                Dim strSQL As String
                ' The ID goes in through the @fldPaymentID placeholder rather than into the SQL
                ' text.
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID"
                Using scmdGetRecord As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmdGetRecord.CommandTimeout = 5
                    ' AddWithValue infers the SQL type from the Long argument, so the parameter is
                    ' sent as bigint.
                    scmdGetRecord.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaGetRecord As SqlDataAdapter = New SqlDataAdapter(scmdGetRecord)
                        dtReturn = New clsDtPAYMENTS
                        ' Rows go straight into the new typed table. An ID with no match leaves it
                        ' empty.
                        sdaGetRecord.Fill(dtReturn)
                    End Using
                End Using
            Catch exSQL As Threading.ThreadAbortException
                poPTO.Exception(exSQL)
                Throw
            Catch exError As Exception
                poPTO.Exception(exError)
                Throw New ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " & exError.Message, exError)
            End Try
            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Runs the same ID filter as GetDataTable and appends strOrderBy after the WHERE clause.
    ''' </summary>
    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldPaymentID As Long) As clsDtPAYMENTS
        Using poPTO As New TraceObject
            Dim dtReturn As clsDtPAYMENTS
            Try
                Dim strSQL As String
                ' ORDER BY must follow WHERE in SQL, so the caller's ordering text goes last. It
                ' follows the same format rules as in GetDataTableLikeSort.
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID ORDER BY " & strOrderBy
                Using scmdGetRecord As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmdGetRecord.CommandTimeout = 5
                    scmdGetRecord.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaGetRecord As SqlDataAdapter = New SqlDataAdapter(scmdGetRecord)
                        dtReturn = New clsDtPAYMENTS
                        ' The adapter and command are disposed on leaving their Using blocks, but
                        ' the filled table stays with the caller.
                        sdaGetRecord.Fill(dtReturn)
                    End Using
                End Using
            Catch exSQL As Threading.ThreadAbortException
                poPTO.Exception(exSQL)
                Throw
            Catch exError As Exception
                poPTO.Exception(exError)
                Throw New ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " & exError.Message, exError)
            End Try
            Return dtReturn
        End Using
    End Function

#End Region

#Region "Get Data Set"

    ''' <summary>
    ''' Loads every PAYMENTS row, unfiltered and unsorted, into a new typed DataSet.
    ''' </summary>
    Friend Overloads Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPAYMENTS
        Using poPTO As New TraceObject
            Dim dsReturn As clsDsPAYMENTS
            Try
                Dim strSQL As String
                ' Without ORDER BY, the row order is whatever the server returns.
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                Using scmdGetRecord As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmdGetRecord.CommandTimeout = 5
                    Using sdaGetRecord As SqlDataAdapter = New SqlDataAdapter(scmdGetRecord)
                        dsReturn = New clsDsPAYMENTS
                        ' The name "PAYMENTS" picks the DataSet table that receives the rows. The
                        ' adapter creates a table by that name if the DataSet has none.
                        sdaGetRecord.Fill(dsReturn, "PAYMENTS")
                    End Using
                End Using
            Catch exSQL As Threading.ThreadAbortException
                poPTO.Exception(exSQL)
                Throw
            Catch exError As Exception
                poPTO.Exception(exError)
                Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & exError.Message, exError)
            End Try
            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' Loads every row into a new typed DataSet, ordered by the caller's strOrderBy text.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsPAYMENTS
        Using poPTO As New TraceObject
            Dim dsReturn As clsDsPAYMENTS
            Try
                Dim strSQL As String
                ' strOrderBy is appended verbatim, as in the other sorting methods.
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] ORDER BY " & strOrderBy
                Using scmdGetRecord As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmdGetRecord.CommandTimeout = 5
                    Using sdaGetRecord As SqlDataAdapter = New SqlDataAdapter(scmdGetRecord)
                        dsReturn = New clsDsPAYMENTS
                        ' The target table name is the same in every DataSet method, so callers
                        ' read the result from the same table whichever overload they used.
                        sdaGetRecord.Fill(dsReturn, "PAYMENTS")
                    End Using
                End Using
            Catch exSQL As Threading.ThreadAbortException
                poPTO.Exception(exSQL)
                Throw
            Catch exError As Exception
                poPTO.Exception(exError)
                Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & exError.Message, exError)
            End Try
            Return dsReturn
        End Using
    End Function

    Friend Overloads Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPAYMENTS
        Using poPTO As New TraceObject
            Dim dsReturn As clsDsPAYMENTS
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aastrNewWhere As New List(Of String)

                ' This is the base query; the WHERE clause is appended only when parameters exist.
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                For Each spParam In aspParams
                    ' A name without a leading '@' is rejected before any SQL runs. The error is
                    ' then wrapped by the general Catch.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' For example, @fldPaymentActive = True plus @fldPaymentProcess = 2 gives
                    ' "WHERE [fldPaymentActive] = @fldPaymentActive AND [fldPaymentProcess] =
                    ' @fldPaymentProcess".
                    aastrNewWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                Next
                If aastrNewWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aastrNewWhere.ToArray, " AND ")
                End If

                Using scmdGetRecord As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmdGetRecord.CommandTimeout = 5
                    ' The same parameter objects supply the values, so each must be a fresh object
                    ' that no other command holds.
                    scmdGetRecord.Parameters.AddRange(aspParams)
                    Using sdaGetRecord As SqlDataAdapter = New SqlDataAdapter(scmdGetRecord)
                        dsReturn = New clsDsPAYMENTS
                        sdaGetRecord.Fill(dsReturn, "PAYMENTS")
                    End Using
                End Using
            Catch exSQL As Threading.ThreadAbortException
                poPTO.Exception(exSQL)
                Throw
            Catch exError As Exception
                poPTO.Exception(exError)
                Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & exError.Message, exError)
            End Try
            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' Exact-match parameter filter plus the caller's ordering. With no parameters it returns every
    ''' row, sorted.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPAYMENTS
        Using poPTO As New TraceObject
            Dim dsReturn As clsDsPAYMENTS
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aastrNewWhere As New List(Of String)

                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Every value is compared with "=", unlike the Like variants, which switch to
                    ' LIKE for strings.
                    aastrNewWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                Next
                If aastrNewWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aastrNewWhere.ToArray, " AND ")
                End If
                ' The ordering is appended whether or not a WHERE clause was added, so it follows
                ' WHERE when both are present.
                strSQL &= " ORDER BY " & strOrderBy
                Using scmdGetRecord As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmdGetRecord.CommandTimeout = 5
                    scmdGetRecord.Parameters.AddRange(aspParams)
                    Using sdaGetRecord As SqlDataAdapter = New SqlDataAdapter(scmdGetRecord)
                        dsReturn = New clsDsPAYMENTS
                        sdaGetRecord.Fill(dsReturn, "PAYMENTS")
                    End Using
                End Using
            Catch exSQL As Threading.ThreadAbortException
                poPTO.Exception(exSQL)
                Throw
            Catch exError As Exception
                poPTO.Exception(exError)
                Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & exError.Message, exError)
            End Try
            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' DataSet counterpart of GetDataTableLikeSort without sorting: string values are compared with
    ''' LIKE, all others with "=".
    ''' </summary>
    Friend Overloads Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPAYMENTS
        Using poPTO As New TraceObject
            Dim dsReturn As clsDsPAYMENTS
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aastrNewWhere As New List(Of String)
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The LIKE decision is made per parameter, so one call can mix LIKE and "="
                    ' conditions.
                    If TypeOf spParam.Value Is String Then
                        ' A string value without '%' or '_' still matches through LIKE, much like
                        ' an equality test.
                        aastrNewWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
                    Else
                        aastrNewWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                    End If
                Next
                If aastrNewWhere.Count > 0 Then
                    ' Conditions are joined only by AND, so every condition must hold for a row to
                    ' be returned.
                    strSQL &= " WHERE " & Join(aastrNewWhere.ToArray, " AND ")
                End If
                Using scmdGetRecord As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmdGetRecord.CommandTimeout = 5
                    ' Parameter names must match the generated placeholders, which were built from
                    ' these same names.
                    scmdGetRecord.Parameters.AddRange(aspParams)
                    Using sdaGetRecord As SqlDataAdapter = New SqlDataAdapter(scmdGetRecord)
                        dsReturn = New clsDsPAYMENTS
                        sdaGetRecord.Fill(dsReturn, "PAYMENTS")
                    End Using
                End Using
            Catch exSQL As Threading.ThreadAbortException
                poPTO.Exception(exSQL)
                Throw
            Catch exError As Exception
                poPTO.Exception(exError)
                Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & exError.Message, exError)
            End Try
            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' Uses the same LIKE-or-equals clause building as GetDataTableLikeSort, but returns a typed
    ''' DataSet.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPAYMENTS
        Using poPTO As New TraceObject
            Dim dsReturn As clsDsPAYMENTS
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aastrNewWhere As New List(Of String)
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The choice rests on the runtime type of Value, not on the parameter's
                    ' declared SqlDbType.
                    If TypeOf spParam.Value Is String Then
                        aastrNewWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
                    Else
                        aastrNewWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                    End If
                Next
                If aastrNewWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aastrNewWhere.ToArray, " AND ")
                End If
                ' The ordering text follows any WHERE clause.
                strSQL &= " ORDER BY " & strOrderBy
                Using scmdGetRecord As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmdGetRecord.CommandTimeout = 5
                    scmdGetRecord.Parameters.AddRange(aspParams)
                    Using sdaGetRecord As SqlDataAdapter = New SqlDataAdapter(scmdGetRecord)
                        dsReturn = New clsDsPAYMENTS
                        sdaGetRecord.Fill(dsReturn, "PAYMENTS")
                    End Using
                End Using
            Catch exSQL As Threading.ThreadAbortException
                poPTO.Exception(exSQL)
                Throw
            Catch exError As Exception
                poPTO.Exception(exError)
                Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & exError.Message, exError)
            End Try
            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' Loads the rows for one fldPaymentID into a new typed DataSet. A missing ID leaves the
    ''' PAYMENTS table empty.
    ''' </summary>
    Friend Overloads Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal lngfldPaymentID As Long) As clsDsPAYMENTS
        Using poPTO As New TraceObject
            Dim dsReturn As clsDsPAYMENTS
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID"
                Using scmdGetRecord As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmdGetRecord.CommandTimeout = 5
                    ' The Long argument is sent as bigint.
                    scmdGetRecord.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaGetRecord As SqlDataAdapter = New SqlDataAdapter(scmdGetRecord)
                        dsReturn = New clsDsPAYMENTS
                        sdaGetRecord.Fill(dsReturn, "PAYMENTS")
                    End Using
                End Using
            Catch exSQL As Threading.ThreadAbortException
                poPTO.Exception(exSQL)
                Throw
            Catch exError As Exception
                poPTO.Exception(exError)
                Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & exError.Message, exError)
            End Try
            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' Filters by one ID, then applies the caller's ordering, and fills a new typed DataSet.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldPaymentID As Long) As clsDsPAYMENTS
        Using poPTO As New TraceObject
            Dim dsReturn As clsDsPAYMENTS
            Try
                Dim strSQL As String
                ' The ORDER BY text follows the fixed WHERE on fldPaymentID.
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID ORDER BY " & strOrderBy
                Using scmdGetRecord As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmdGetRecord.CommandTimeout = 5
                    scmdGetRecord.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaGetRecord As SqlDataAdapter = New SqlDataAdapter(scmdGetRecord)
                        dsReturn = New clsDsPAYMENTS
                        sdaGetRecord.Fill(dsReturn, "PAYMENTS")
                    End Using
                End Using
            Catch exSQL As Threading.ThreadAbortException
                poPTO.Exception(exSQL)
                Throw
            Catch exError As Exception
                poPTO.Exception(exError)
                Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & exError.Message, exError)
            End Try
            Return dsReturn
        End Using
    End Function

#End Region

#Region "Get Record"

    ''' <summary>
    ''' Runs the same query and fills the same kind of result as GetDataSet with an ID. Only the
    ''' error message prefix differs.
    ''' </summary>
    Friend Overloads Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal lngfldPaymentID As Long) As clsDsPAYMENTS
        Using poPTO As New TraceObject
            Dim dsReturn As clsDsPAYMENTS
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID"
                Using scmdGetRecord As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmdGetRecord.CommandTimeout = 5
                    scmdGetRecord.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaGetRecord As SqlDataAdapter = New SqlDataAdapter(scmdGetRecord)
                        dsReturn = New clsDsPAYMENTS
                        ' An ID with no match leaves the DataSet's PAYMENTS table empty rather
                        ' than returning Nothing.
                        sdaGetRecord.Fill(dsReturn, "PAYMENTS")
                    End Using
                End Using
            Catch exSQL As Threading.ThreadAbortException
                poPTO.Exception(exSQL)
                Throw
            Catch exError As Exception
                poPTO.Exception(exError)
                Throw New ApplicationException("clsDbPAYMENTS.GetRecord: Error retrieving data from table ""PAYMENTS"": " & exError.Message, exError)
            End Try
            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' Exact-match parameter filter with the same behaviour as the ParamArray GetDataSet. Only the
    ''' error message prefix differs.
    ''' </summary>
    Friend Overloads Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPAYMENTS
        Using poPTO As New TraceObject
            Dim dsReturn As clsDsPAYMENTS
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aastrNewWhere As New List(Of String)
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    aastrNewWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                Next
                ' With no parameters no WHERE is added, so this call returns the whole table, not
                ' a single record.
                If aastrNewWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aastrNewWhere.ToArray, " AND ")
                End If
                Using scmdGetRecord As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmdGetRecord.CommandTimeout = 5
                    ' The parameters must be fresh objects whose names match the generated
                    ' placeholders.
                    scmdGetRecord.Parameters.AddRange(aspParams)
                    Using sdaGetRecord As SqlDataAdapter = New SqlDataAdapter(scmdGetRecord)
                        dsReturn = New clsDsPAYMENTS
                        sdaGetRecord.Fill(dsReturn, "PAYMENTS")
                    End Using
                End Using
            Catch exSQL As Threading.ThreadAbortException
                poPTO.Exception(exSQL)
                Throw
            Catch exError As Exception
                poPTO.Exception(exError)
                Throw New ApplicationException("clsDbPAYMENTS.GetRecord: Error retrieving data from table ""PAYMENTS"": " & exError.Message, exError)
            End Try
            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' LIKE-for-strings filter with the same behaviour as GetDataSetLike. Only the error message
    ''' prefix differs.
    ''' </summary>
    Friend Overloads Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPAYMENTS
        Using poPTO As New TraceObject
            Dim dsReturn As clsDsPAYMENTS
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aastrNewWhere As New List(Of String)
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Non-string values, including DBNull, fall to "=".
                    If TypeOf spParam.Value Is String Then
                        aastrNewWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
                    Else
                        aastrNewWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                    End If
                Next
                If aastrNewWhere.Count > 0 Then
                    ' As in the other filters, an empty parameter array returns every row.
                    strSQL &= " WHERE " & Join(aastrNewWhere.ToArray, " AND ")
                End If
                Using scmdGetRecord As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmdGetRecord.CommandTimeout = 5
                    scmdGetRecord.Parameters.AddRange(aspParams)
                    Using sdaGetRecord As SqlDataAdapter = New SqlDataAdapter(scmdGetRecord)
                        dsReturn = New clsDsPAYMENTS
                        sdaGetRecord.Fill(dsReturn, "PAYMENTS")
                    End Using
                End Using
            Catch exSQL As Threading.ThreadAbortException
                poPTO.Exception(exSQL)
                Throw
            Catch exError As Exception
                poPTO.Exception(exError)
                Throw New ApplicationException("clsDbPAYMENTS.GetRecord: Error retrieving data from table ""PAYMENTS"": " & exError.Message, exError)
            End Try
            Return dsReturn
        End Using
    End Function

#End Region

#Region "Get Data Row"

    ''' <summary>
    ''' Runs an unfiltered, unsorted select inside the given transaction and returns the first row
    ''' as a typed row, or Nothing when the table has no rows.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbPAYMENTS.clsDrPAYMENTS
        Using poPTO As New TraceObject
            ' Nothing is the result whenever the query returns no rows.
            Dim drReturn As clsDbPAYMENTS.clsDrPAYMENTS = Nothing
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                ' SqlClient rejects a command on a connection that has a pending local transaction
                ' unless the command's Transaction is set. It also requires that transaction to
                ' belong to scConnection.
                Using scmdGetRecord As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    ' The same five-second limit applies here as in the other methods.
                    scmdGetRecord.CommandTimeout = 5
                    Using sdaGetRecord As SqlDataAdapter = New SqlDataAdapter(scmdGetRecord)
                        Using dtToReturn As clsDtPAYMENTS = New clsDtPAYMENTS()
                            ' The whole table is loaded to produce one row, so the cost grows with
                            ' the size of the table.
                            sdaGetRecord.Fill(dtToReturn)
                            ' Without ORDER BY, SQL Server does not guarantee which row comes
                            ' first, so the row returned is whichever the server sent first.
                            If dtToReturn.Rows.Count > 0 Then
                                ' The cast depends on the typed table creating its rows as
                                ' clsDrPAYMENTS.
                                drReturn = CType(dtToReturn.Rows(0), clsDbPAYMENTS.clsDrPAYMENTS)
                            End If
                        End Using
                    End Using
                End Using
            Catch exSQL As Threading.ThreadAbortException
                poPTO.Exception(exSQL)
                Throw
            Catch exError As Exception
                poPTO.Exception(exError)
                ' As elsewhere, the original exception is kept as InnerException behind this
                ' method's prefix.
                Throw New ApplicationException("clsDbPAYMENTS.GetDataRow: Error retrieving data from table ""PAYMENTS"": " & exError.Message, exError)
            End Try
            ' The returned row keeps its reference to the table that created it.
            Return drReturn
        End Using
    End Function

#End Region


End Class
