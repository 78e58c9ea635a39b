' Reads rows of the PosBarcodeFormats table (columns ID, PrefixMatch and DataFormat) through a
' caller-supplied SqlConnection and returns them as a typed data set, a typed table or a single
' typed row. The parameter-driven variants build their WHERE clause from the SqlParameter names.
' Each name, minus its leading @, is taken as a column and the conditions are joined with AND. The
' Like variants compare string values with LIKE, and the Sort variants append an ORDER BY. Every
' method runs inside a TraceObject and reports any exception to it. A ThreadAbortException is
' passed on unchanged; any other error is wrapped in an ApplicationException that keeps the
' original as InnerException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosBarcodeFormats
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosBarcodeFormats
        ' The TraceObject encloses the whole body including the Return, so it is disposed after
        ' the result is handed back or after an exception leaves the method.
        Using tc As New TraceObject
            Dim dsData As clsDsPosBarcodeFormats

            Try
                Dim strSql As String
                Dim lsParams As New List(Of String)

                strSql = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

                ' Each parameter name doubles as the column name, so a name must start with @ and,
                ' once stripped, name a real column; otherwise the server rejects the statement
                ' and the error is wrapped below.
                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        ' This throw is inside the Try, so the generic Catch wraps it again; the
                        ' caller sees the GetDataSet prefix message with this exception as
                        ' InnerException.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' Trim("@"c) strips @ from both ends of the name, and the square brackets
                    ' quote the column, e.g. "@PrefixMatch" becomes "[PrefixMatch] =
                    ' @PrefixMatch".
                    lsParams.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                Next
                ' An empty ParamArray leaves lsParams empty and skips the WHERE clause entirely
                ' rather than emitting a bare " WHERE ".
                If lsParams.Count > 0 Then
                    strSql &= " WHERE " & Join(lsParams.ToArray, " AND ")
                End If

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    ' Allows the query 60 seconds instead of the SqlCommand default before a
                    ' timeout exception is raised and wrapped below.
                    cmCommand.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached here, so their names must
                    ' match the placeholders written into strSql above.
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        ' dsData is only assigned here; if anything earlier fails, both Catch
                        ' blocks rethrow, so the Return never sees it unassigned.
                        dsData = New clsDsPosBarcodeFormats
                        ' Naming the table "PosBarcodeFormats" makes Fill load rows into the typed
                        ' set's table of that name. SqlDataAdapter.Fill opens a closed connection
                        ' for the call and closes it again, and it leaves an already open
                        ' connection open.
                        daAdapter.Fill(dsData, "PosBarcodeFormats")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' The abort is logged and rethrown as-is, so callers see the ThreadAbortException
                ' itself rather than a wrapped ApplicationException.
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                ' The wrapper message appends the original message and keeps ex as InnerException,
                ' so the SQL error details survive for the caller.
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataSet: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Same filtering as GetDataSet with equality conditions, plus an ORDER BY that follows the
    ''' WHERE clause. A Nothing or empty strOrderBy becomes "ORDER BY (SELECT NULL)". That keeps the
    ''' statement valid but leaves the row order up to the server.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosBarcodeFormats
        Using tc As New TraceObject
            Dim dsData As clsDsPosBarcodeFormats

            Try
                Dim strSql As String
                Dim lsParams As New List(Of String)

                strSql = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

                ' Same name validation and equality-condition building as in GetDataSet; both
                ' loops must stay in step if the WHERE rules change.
                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    lsParams.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                Next
                If lsParams.Count > 0 Then
                    strSql &= " WHERE " & Join(lsParams.ToArray, " AND ")
                End If
                ' strOrderBy is appended as written and must be a valid ORDER BY list such as
                ' "[PrefixMatch], [ID] DESC".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        dsData = New clsDsPosBarcodeFormats
                        daAdapter.Fill(dsData, "PosBarcodeFormats")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataSet: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dsData
        End Using
    End Function

    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosBarcodeFormats
        Using tc As New TraceObject
            Dim dsData As clsDsPosBarcodeFormats

            Try
                Dim strSql As String
                Dim lsParams As New List(Of String)

                strSql = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value when this loop runs.
                    ' Nothing, DBNull or any non-String value falls to the equality branch.
                    If TypeOf spCurrent.Value Is String Then
                        ' A String value without % or _ still goes through LIKE, which then
                        ' behaves as an exact match apart from any wildcard characters the value
                        ' contains.
                        lsParams.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                    Else
                        lsParams.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                    End If
                Next
                If lsParams.Count > 0 Then
                    strSql &= " WHERE " & Join(lsParams.ToArray, " AND ")
                End If

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        dsData = New clsDsPosBarcodeFormats
                        daAdapter.Fill(dsData, "PosBarcodeFormats")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataSet: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE/equality rule of GetDataSetLike with the ORDER BY handling of
    ''' GetDataSetSort, so strOrderBy sorts only the rows the LIKE filter keeps.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosBarcodeFormats
        Using tc As New TraceObject
            Dim dsData As clsDsPosBarcodeFormats

            Try
                Dim strSql As String
                Dim lsParams As New List(Of String)

                strSql = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' Same type test as in GetDataSetLike: only String values get LIKE, and
                    ' everything else is compared with equality.
                    If TypeOf spCurrent.Value Is String Then
                        lsParams.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                    Else
                        lsParams.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                    End If
                Next
                If lsParams.Count > 0 Then
                    strSql &= " WHERE " & Join(lsParams.ToArray, " AND ")
                End If
                ' The ORDER BY is appended after the optional WHERE. With no parameters the
                ' statement becomes "SELECT ... FROM [PosBarcodeFormats] ORDER BY " plus the sort
                ' text.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        dsData = New clsDsPosBarcodeFormats
                        daAdapter.Fill(dsData, "PosBarcodeFormats")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataSet: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' An Integer second argument selects this overload rather than the ParamArray one, because
    ''' Integer is not an SqlParameter. The result holds the rows whose ID equals intID, or an empty
    ''' table when none match.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal intID As Integer) As clsDsPosBarcodeFormats
        Using tc As New TraceObject
            Dim dsData As clsDsPosBarcodeFormats

            Try
                Dim strSql As String

                strSql = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID"

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Integer value, so @ID is sent as
                    ' an int parameter.
                    cmCommand.Parameters.AddWithValue("@ID", intID)

                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        dsData = New clsDsPosBarcodeFormats
                        daAdapter.Fill(dsData, "PosBarcodeFormats")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataSet: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' The ID filter of the Integer overload combined with the same empty-order fallback used by
    ''' the other Sort methods.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intID As Integer) As clsDsPosBarcodeFormats
        Using tc As New TraceObject
            Dim dsData As clsDsPosBarcodeFormats

            Try
                Dim strSql As String

                ' strOrderBy follows the ID filter as written.
                strSql = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    ' The placeholder name @ID is fixed in strSql above, so the name added here
                    ' must stay identical.
                    cmCommand.Parameters.AddWithValue("@ID", intID)

                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        dsData = New clsDsPosBarcodeFormats
                        daAdapter.Fill(dsData, "PosBarcodeFormats")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataSet: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dsData
        End Using
    End Function


    ''' <summary>
    ''' Runs the same ID query as GetDataSet(scConnection, intID) and returns a data set rather than
    ''' a single row. Only the prefix of its error message differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal intID As Integer) As clsDsPosBarcodeFormats
        Using tc As New TraceObject
            Dim dsData As clsDsPosBarcodeFormats

            Try
                Dim strSql As String

                strSql = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID"

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    ' The value passes as a parameter rather than being spliced into strSql, so
                    ' any Integer, including zero or negative, simply matches no row if absent.
                    cmCommand.Parameters.AddWithValue("@ID", intID)

                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        dsData = New clsDsPosBarcodeFormats
                        daAdapter.Fill(dsData, "PosBarcodeFormats")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetRecord: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Builds exactly the same equality WHERE clause as the ParamArray GetDataSet and returns every
    ''' matching row, not just one. With no parameters it returns the whole table.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosBarcodeFormats
        Using tc As New TraceObject
            Dim dsData As clsDsPosBarcodeFormats

            Try
                Dim strSql As String
                Dim lsParams As New List(Of String)

                strSql = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' Same column-from-name rule as the other ParamArray methods: "@DataFormat"
                    ' becomes "[DataFormat] = @DataFormat".
                    lsParams.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                Next
                If lsParams.Count > 0 Then
                    strSql &= " WHERE " & Join(lsParams.ToArray, " AND ")
                End If

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        dsData = New clsDsPosBarcodeFormats
                        daAdapter.Fill(dsData, "PosBarcodeFormats")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetRecord: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' The GetRecord counterpart of GetDataSetLike: String values use LIKE and other values use
    ''' equality. All matching rows come back in the data set.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosBarcodeFormats
        Using tc As New TraceObject
            Dim dsData As clsDsPosBarcodeFormats

            Try
                Dim strSql As String
                Dim lsParams As New List(Of String)

                strSql = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' Type-driven choice between LIKE and equality, identical to the test in the
                    ' other Like methods.
                    If TypeOf spCurrent.Value Is String Then
                        lsParams.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                    Else
                        lsParams.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                    End If
                Next
                If lsParams.Count > 0 Then
                    strSql &= " WHERE " & Join(lsParams.ToArray, " AND ")
                End If

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        dsData = New clsDsPosBarcodeFormats
                        daAdapter.Fill(dsData, "PosBarcodeFormats")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetRecord: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole table into a temporary typed table and returns its first row, or Nothing
    ''' when the table is empty. The command runs under stTransaction, which must belong to
    ''' scConnection when one is given.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction) As clsDrPosBarcodeFormats
        Using tc As New TraceObject
            Dim drData As clsDrPosBarcodeFormats = Nothing

            Try
                Dim strSql As String

                strSql = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

                ' Passing the transaction to the SqlCommand constructor enlists the query in it,
                ' so rows written earlier in the same transaction are visible here.
                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60

                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Using dtTable As New clsDtPosBarcodeFormats
                            ' Without an ORDER BY, the row at index 0 is whichever row the server
                            ' returns first.
                            daAdapter.Fill(dtTable)

                            ' An empty result leaves drData as Nothing, so callers must test for
                            ' Nothing before reading columns.
                            If dtTable.Rows.Count > 0 Then
                                drData = dtTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataRow: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Same equality WHERE building as GetDataSet, run under stTransaction. Only the first matching
    ''' row is returned, and Nothing when none match.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosBarcodeFormats
        Using tc As New TraceObject
            Dim drData As clsDrPosBarcodeFormats = Nothing

            Try
                Dim strSql As String
                Dim lsParams As New List(Of String)

                strSql = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' With no parameters the WHERE is skipped and this behaves like the
                    ' parameterless GetDataRow overload.
                    lsParams.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                Next
                If lsParams.Count > 0 Then
                    strSql &= " WHERE " & Join(lsParams.ToArray, " AND ")
                End If

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Using dtTable As New clsDtPosBarcodeFormats
                            daAdapter.Fill(dtTable)

                            If dtTable.Rows.Count > 0 Then
                                ' Any further matching rows are read from the server but dropped;
                                ' only index 0 is handed back.
                                drData = dtTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataRow: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Single-row form of the Like search. String values use LIKE, other values use equality, and
    ''' the first matching row or Nothing is returned.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosBarcodeFormats
        Using tc As New TraceObject
            Dim drData As clsDrPosBarcodeFormats = Nothing

            Try
                Dim strSql As String
                Dim lsParams As New List(Of String)

                strSql = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' A String value such as "12%" widens the match to many rows, of which only
                    ' the first is kept below.
                    If TypeOf spCurrent.Value Is String Then
                        lsParams.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                    Else
                        lsParams.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                    End If
                Next
                If lsParams.Count > 0 Then
                    strSql &= " WHERE " & Join(lsParams.ToArray, " AND ")
                End If

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Using dtTable As New clsDtPosBarcodeFormats
                            daAdapter.Fill(dtTable)

                            If dtTable.Rows.Count > 0 Then
                                drData = dtTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataRow: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Looks up rows with ID equal to intID inside stTransaction and returns the first, or Nothing
    ''' when there is no such row.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intID As Integer) As clsDrPosBarcodeFormats
        Using tc As New TraceObject
            Dim drData As clsDrPosBarcodeFormats = Nothing

            Try
                Dim strSql As String

                strSql = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID"

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' As in the other ID overloads, the @ID placeholder in strSql must match this
                    ' parameter name exactly.
                    cmCommand.Parameters.AddWithValue("@ID", intID)

                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Using dtTable As New clsDtPosBarcodeFormats
                            daAdapter.Fill(dtTable)

                            If dtTable.Rows.Count > 0 Then
                                drData = dtTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataRow: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Loads every row of PosBarcodeFormats into a new typed table under stTransaction. An empty
    ''' table yields a table with zero rows rather than Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction) As clsDtPosBarcodeFormats
        Using tc As New TraceObject
            Dim dtData As clsDtPosBarcodeFormats

            Try
                Dim strSql As String

                strSql = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60

                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        dtData = New clsDtPosBarcodeFormats
                        ' Filling the typed table directly, rather than a data set, means the
                        ' caller gets the table object itself with its typed columns already
                        ' defined.
                        daAdapter.Fill(dtData)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                ' Any failure, including a bad transaction or a connection that cannot be opened,
                ' surfaces as an ApplicationException with the original as InnerException.
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataTable: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dtData
        End Using
    End Function

End Class
