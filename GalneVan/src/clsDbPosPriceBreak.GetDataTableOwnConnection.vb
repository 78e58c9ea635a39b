' Reads and updates rows of the PosPriceBreak table through SqlClient. Read methods return either
' the first matching row as a clsDrPosPriceBreak or the whole result as a clsDtPosPriceBreak. Each
' read opens its own connection from g_strConnectionString and runs a fixed twelve-column SELECT.
' It can add a WHERE clause built from the caller's parameter names, using equality, or LIKE for
' string values in the Like variants, and an ORDER BY checked by CheckOrderBy. Update runs instead
' on the caller's connection and transaction. Each data-access method reports exceptions to a
' modPerformance.TraceObject, rethrows thread aborts unchanged, and wraps other errors in an
' ApplicationException that keeps the original as InnerException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosPriceBreak

    ''' <summary>
    ''' Updates a record in table PosPriceBreak.
    ''' </summary>
    ''' <param name="scConnection">Database connection to use</param>
    ''' <param name="stTransaction">Transaction to use</param>
    ''' <param name="guidPriceBreakID">The ID of the record to be updated</param>
    ''' <param name="aspParams">Parameters for the columns to be set</param>
    Friend Shared Sub Update(scConnection As SqlConnection, _
            stTransaction As SqlTransaction, _
            guidPriceBreakID As Guid, _
            ParamArray aspParams As SqlParameter())
        ' Update does not open or close a connection itself, so the caller must pass a connection
        ' that is already open. If it passes a transaction, that transaction must belong to the
        ' same connection, and the update then commits or rolls back with it.
        Using objPerformanceTrace = New modPerformance.TraceObject()
            Dim strCmd As String
            Dim strSetClauses As New List(Of String)

            Try
                ' Each parameter name also serves as its column name. A name without a leading @
                ' is rejected before any SQL is sent, and the check runs inside the Try, so the
                ' rejection reaches the caller wrapped by the catch below.
                For Each spCurrent In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' TrimStart strips only the leading @. For example, "@Name" and "@Active" give
                    ' "SET [Name] = @Name, [Active] = @Active".
                    strSetClauses.Add("[" & spCurrent.ParameterName.TrimStart("@"c) & "] = " & spCurrent.ParameterName)
                Next

                ' The row to change is always picked by guidPriceBreakID through @PriceBreakID.
                ' None of the caller's parameters takes part in the WHERE clause.
                strCmd = "UPDATE [PosPriceBreak] SET " & String.Join(", ", strSetClauses.ToArray()) _
                    & " WHERE [PriceBreakID] = @PriceBreakID"

                ' @PriceBreakID is given an explicit UniqueIdentifier type. The caller's
                ' parameters are then attached as given, and SqlClient binds them by name, so
                ' their order need not match the SET list. A SqlParameter can belong to only one
                ' parameter collection, so each call needs fresh parameter objects. The
                ' affected-row count from ExecuteNonQuery is not used, so an ID that matches no
                ' row completes without any error.
                Using cmdDb As New SqlCommand(strCmd, scConnection, stTransaction)
                    'Command properties
                    cmdDb.CommandTimeout = 60

                    'Primary key parameter
                    cmdDb.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakID

                    'Additional parameters
                    cmdDb.Parameters.AddRange(aspParams)

                    'Execute command
                    cmdDb.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is logged and then rethrown as it is, so callers see the abort
                ' itself and not an ApplicationException.
                objPerformanceTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                ' Any other failure, including a SQL error or the missing-@ check above, is logged
                ' and wrapped with the method name and the original message. The original
                ' exception is kept as InnerException.
                Throw New ApplicationException("clsDbPosPriceBreak.Update: Error updating record in table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Accepts only a list of column names, each optionally followed by ASC or DESC.
    ''' </summary>
    Private Shared Function CheckOrderBy(strOrderBy As String) As String
        ' A null input becomes an empty string, and the pattern needs at least one name character,
        ' so null or blank input is rejected. Each name may contain only letters, digits,
        ' underscores, dots and square brackets. It may be followed by whitespace and ASC or DESC
        ' in any case, and names are separated by commas. For example, "[Grade] desc, Name"
        ' passes, while "LEN(Name)" or "Name DESC DESC" throws.
        If Not Regex.IsMatch(If(strOrderBy, ""), "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' The input is returned unchanged, surrounding whitespace included, and callers append it
        ' directly after " ORDER BY ".
        CheckOrderBy = strOrderBy
    End Function

#Region " GetDataRow Methods "

    ''' <summary>
    ''' The query has no WHERE and no ORDER BY, so the result is whichever row the server returns
    ''' first. It is Nothing when the table is empty.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrPosPriceBreak
        Using objPerformanceTrace = New modPerformance.TraceObject()
            Dim drPosPriceBreak As clsDrPosPriceBreak = Nothing

            Try
                Const strCmd As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" _
                    & " FROM [PosPriceBreak]"

                ' Each read opens a fresh connection and runs outside any transaction a caller may
                ' hold on another connection.
                Using conCurrent As New SqlConnection(g_strConnectionString)
                    conCurrent.Open()
                    Using cmdDb As New SqlCommand(strCmd, conCurrent)
                        cmdDb.CommandTimeout = 60
                        Using adaDb As New SqlDataAdapter(cmdDb)
                            Using dtPosPriceBreak As New clsDtPosPriceBreak
                                ' The adapter loads every row returned into the typed table, even
                                ' though only the first row is kept.
                                adaDb.Fill(dtPosPriceBreak)
                                If dtPosPriceBreak.Rows.Count > 0 Then
                                    ' The cast needs clsDtPosPriceBreak to create its rows as
                                    ' clsDrPosPriceBreak. An InvalidCastException here would be
                                    ' wrapped by the general catch.
                                    drPosPriceBreak = DirectCast(dtPosPriceBreak.Rows(0), clsDrPosPriceBreak)
                                End If
                            End Using
                        End Using
                    End Using

                    conCurrent.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataRow: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try

            ' The result is assigned after the Try, so Nothing reaches the caller when no row
            ' matched. If any step throws, this line is never reached.
            GetDataRow = drPosPriceBreak
        End Using
    End Function

    ''' <summary>
    ''' All parameters must match by equality and are joined with AND. With no parameters, the query
    ''' is the same as the parameterless overload.
    ''' </summary>
    Friend Shared Function GetDataRow(ParamArray aspParams() As SqlParameter) As clsDrPosPriceBreak
        Using objPerformanceTrace = New modPerformance.TraceObject()
            Dim drPosPriceBreak As clsDrPosPriceBreak = Nothing

            Try
                Dim strCmd As String
                Dim spParam As SqlParameter
                Dim strWhereClauses As New List(Of String)

                strCmd = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" _
                    & " FROM [PosPriceBreak]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes @ from both ends of the name. For example, "@CategoryID" and
                    ' "@Active" give " WHERE [CategoryID] = @CategoryID AND [Active] = @Active".
                    strWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' An empty parameter list adds no WHERE clause, so every row qualifies.
                If strWhereClauses.Count > 0 Then
                    strCmd = strCmd & " WHERE " & Join(strWhereClauses.ToArray(), " AND ")
                End If

                Using conCurrent As New SqlConnection(g_strConnectionString)
                    conCurrent.Open()
                    Using cmdDb As New SqlCommand(strCmd, conCurrent)
                        cmdDb.CommandTimeout = 60
                        ' The caller's parameter objects supply the values directly. Because a
                        ' parameter can sit in only one collection, they must not already belong
                        ' to another command.
                        cmdDb.Parameters.AddRange(aspParams)
                        Using adaDb As New SqlDataAdapter(cmdDb)
                            Using dtPosPriceBreak As New clsDtPosPriceBreak
                                adaDb.Fill(dtPosPriceBreak)
                                If dtPosPriceBreak.Rows.Count > 0 Then
                                    ' Only the first of possibly several matching rows is
                                    ' returned, and no order is applied to decide which one.
                                    drPosPriceBreak = DirectCast(dtPosPriceBreak.Rows(0), clsDrPosPriceBreak)
                                End If
                            End Using
                        End Using
                    End Using

                    conCurrent.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataRow: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try

            GetDataRow = drPosPriceBreak
        End Using
    End Function

    Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrPosPriceBreak
        Using objPerformanceTrace = New modPerformance.TraceObject()
            Dim drPosPriceBreak As clsDrPosPriceBreak = Nothing

            Try
                Dim strCmd As String
                Dim spParam As SqlParameter
                Dim strWhereClauses As New List(Of String)

                strCmd = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" _
                    & " FROM [PosPriceBreak]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice rests on the runtime type of Value, not on the parameter's
                    ' SqlDbType. A parameter whose Value is Nothing is not a String and so gets
                    ' "=".
                    If TypeOf spParam.Value Is String Then
                        strWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If strWhereClauses.Count > 0 Then
                    strCmd = strCmd & " WHERE " & Join(strWhereClauses.ToArray(), " AND ")
                End If

                Using conCurrent As New SqlConnection(g_strConnectionString)
                    conCurrent.Open()
                    Using cmdDb As New SqlCommand(strCmd, conCurrent)
                        cmdDb.CommandTimeout = 60
                        cmdDb.Parameters.AddRange(aspParams)
                        Using adaDb As New SqlDataAdapter(cmdDb)
                            Using dtPosPriceBreak As New clsDtPosPriceBreak
                                adaDb.Fill(dtPosPriceBreak)
                                If dtPosPriceBreak.Rows.Count > 0 Then
                                    drPosPriceBreak = DirectCast(dtPosPriceBreak.Rows(0), clsDrPosPriceBreak)
                                End If
                            End Using
                        End Using
                    End Using

                    conCurrent.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataRow: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try

            GetDataRowLike = drPosPriceBreak
        End Using
    End Function

    ''' <summary>
    ''' A primary-key lookup that returns Nothing when no row has that ID.
    ''' </summary>
    Friend Shared Function GetDataRow(guidPriceBreakID As Guid) As clsDrPosPriceBreak
        Using objPerformanceTrace = New modPerformance.TraceObject()
            Dim drPosPriceBreak As clsDrPosPriceBreak = Nothing

            Try
                Const strCmd As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" _
                    & " FROM [PosPriceBreak]" _
                    & " WHERE [PriceBreakID] = @PriceBreakID"

                Using conCurrent As New SqlConnection(g_strConnectionString)
                    conCurrent.Open()
                    Using cmdDb As New SqlCommand(strCmd, conCurrent)
                        cmdDb.CommandTimeout = 60
                        ' AddWithValue infers the UniqueIdentifier type from the Guid value.
                        cmdDb.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)
                        Using adaDb As New SqlDataAdapter(cmdDb)
                            Using dtPosPriceBreak As New clsDtPosPriceBreak
                                adaDb.Fill(dtPosPriceBreak)
                                If dtPosPriceBreak.Rows.Count > 0 Then
                                    drPosPriceBreak = DirectCast(dtPosPriceBreak.Rows(0), clsDrPosPriceBreak)
                                End If
                            End Using
                        End Using
                    End Using

                    conCurrent.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataRow: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try

            GetDataRow = drPosPriceBreak
        End Using
    End Function

#End Region

#Region " GetDataTable Methods "

#Region " Query Data "

    ''' <summary>
    ''' Returns every row of the table, unsorted. When there are no rows, the result is an empty
    ''' table, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtPosPriceBreak
        Using objPerformanceTrace = New modPerformance.TraceObject()
            Dim dtPosPriceBreak As clsDtPosPriceBreak

            Try
                Const strCmd As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" _
                    & " FROM [PosPriceBreak]"

                Using conCurrent As New SqlConnection(g_strConnectionString)
                    conCurrent.Open()
                    Using cmdDb As New SqlCommand(strCmd, conCurrent)
                        cmdDb.CommandTimeout = 60
                        Using adaDb As New SqlDataAdapter(cmdDb)
                            ' The table is created inside the Try. Every catch path throws, so the
                            ' return assignment below only ever sees an initialized variable.
                            dtPosPriceBreak = New clsDtPosPriceBreak
                            adaDb.Fill(dtPosPriceBreak)
                        End Using
                    End Using

                    conCurrent.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try

            ' The returned table is not disposed here, unlike in the GetDataRow methods, so the
            ' caller owns it.
            GetDataTable = dtPosPriceBreak
        End Using
    End Function

    ''' <summary>
    ''' Returns every row, ordered by a caller-supplied column list. Text that fails CheckOrderBy
    ''' raises an exception inside the Try, so it reaches the caller wrapped, with "Invalid ORDER BY
    ''' clause" as the inner message.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDtPosPriceBreak
        Using objPerformanceTrace = New modPerformance.TraceObject()
            Dim dtPosPriceBreak As clsDtPosPriceBreak

            Try
                ' CheckOrderBy runs while the command text is built, before a connection is
                ' opened. Invalid sort text therefore never reaches the server.
                Dim strCmd As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" _
                    & " FROM [PosPriceBreak]" _
                    & " ORDER BY " & CheckOrderBy(strOrderBy)

                Using conCurrent As New SqlConnection(g_strConnectionString)
                    conCurrent.Open()
                    Using cmdDb As New SqlCommand(strCmd, conCurrent)
                        cmdDb.CommandTimeout = 60
                        Using adaDb As New SqlDataAdapter(cmdDb)
                            dtPosPriceBreak = New clsDtPosPriceBreak
                            adaDb.Fill(dtPosPriceBreak)
                        End Using
                    End Using

                    conCurrent.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try

            GetDataTableSort = dtPosPriceBreak
        End Using
    End Function

    ''' <summary>
    ''' Builds the same equality filter as the parameter overload of GetDataRow but returns all
    ''' matching rows. With no parameters, it returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreak
        Using objPerformanceTrace = New modPerformance.TraceObject()
            Dim dtPosPriceBreak As clsDtPosPriceBreak

            Try
                Dim strCmd As String
                Dim spParam As SqlParameter
                Dim strWhereClauses As New List(Of String)

                strCmd = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" _
                    & " FROM [PosPriceBreak]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' For example, "@LocationID" alone gives " WHERE [LocationID] = @LocationID".
                    strWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If strWhereClauses.Count > 0 Then
                    strCmd = strCmd & " WHERE " & Join(strWhereClauses.ToArray(), " AND ")
                End If

                Using conCurrent As New SqlConnection(g_strConnectionString)
                    conCurrent.Open()
                    Using cmdDb As New SqlCommand(strCmd, conCurrent)
                        cmdDb.CommandTimeout = 60
                        ' The parameters must be fresh objects that are not already attached to
                        ' another command.
                        cmdDb.Parameters.AddRange(aspParams)
                        Using adaDb As New SqlDataAdapter(cmdDb)
                            dtPosPriceBreak = New clsDtPosPriceBreak
                            adaDb.Fill(dtPosPriceBreak)
                        End Using
                    End Using

                    conCurrent.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try

            GetDataTable = dtPosPriceBreak
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter with a checked ORDER BY. Names missing a leading @ are rejected
    ''' in the loop before the sort text is checked.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreak
        Using objPerformanceTrace = New modPerformance.TraceObject()
            Dim dtPosPriceBreak As clsDtPosPriceBreak

            Try
                Dim strCmd As String
                Dim spParam As SqlParameter
                Dim strWhereClauses As New List(Of String)

                strCmd = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" _
                    & " FROM [PosPriceBreak]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    strWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If strWhereClauses.Count > 0 Then
                    strCmd = strCmd & " WHERE " & Join(strWhereClauses.ToArray(), " AND ")
                End If

                ' ORDER BY has to follow the WHERE clause in SQL, so it is appended only after the
                ' filter is complete, or straight after FROM when no parameters are given.
                strCmd = strCmd & " ORDER BY " & CheckOrderBy(strOrderBy)

                Using conCurrent As New SqlConnection(g_strConnectionString)
                    conCurrent.Open()
                    Using cmdDb As New SqlCommand(strCmd, conCurrent)
                        cmdDb.CommandTimeout = 60
                        cmdDb.Parameters.AddRange(aspParams)
                        Using adaDb As New SqlDataAdapter(cmdDb)
                            dtPosPriceBreak = New clsDtPosPriceBreak
                            adaDb.Fill(dtPosPriceBreak)
                        End Using
                    End Using

                    conCurrent.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try

            GetDataTableSort = dtPosPriceBreak
        End Using
    End Function

    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreak
        Using objPerformanceTrace = New modPerformance.TraceObject()
            Dim dtPosPriceBreak As clsDtPosPriceBreak

            Try
                Dim strCmd As String
                Dim spParam As SqlParameter
                Dim strWhereClauses As New List(Of String)

                strCmd = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" _
                    & " FROM [PosPriceBreak]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Wildcards take effect only when the caller puts them in the string value, so
                    ' a plain string acts as an exact match.
                    If TypeOf spParam.Value Is String Then
                        strWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If strWhereClauses.Count > 0 Then
                    strCmd = strCmd & " WHERE " & Join(strWhereClauses.ToArray(), " AND ")
                End If

                Using conCurrent As New SqlConnection(g_strConnectionString)
                    conCurrent.Open()
                    Using cmdDb As New SqlCommand(strCmd, conCurrent)
                        cmdDb.CommandTimeout = 60
                        cmdDb.Parameters.AddRange(aspParams)
                        Using adaDb As New SqlDataAdapter(cmdDb)
                            dtPosPriceBreak = New clsDtPosPriceBreak
                            adaDb.Fill(dtPosPriceBreak)
                        End Using
                    End Using

                    conCurrent.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try

            GetDataTableLike = dtPosPriceBreak
        End Using
    End Function

    ''' <summary>
    ''' The same LIKE-or-equality filter as GetDataTableLike, followed by a checked ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreak
        Using objPerformanceTrace = New modPerformance.TraceObject()
            Dim dtPosPriceBreak As clsDtPosPriceBreak

            Try
                Dim strCmd As String
                Dim spParam As SqlParameter
                Dim strWhereClauses As New List(Of String)

                strCmd = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" _
                    & " FROM [PosPriceBreak]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        strWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If strWhereClauses.Count > 0 Then
                    strCmd = strCmd & " WHERE " & Join(strWhereClauses.ToArray(), " AND ")
                End If

                ' The sort text is validated here, after the parameter names, and any failure is
                ' wrapped by the general catch.
                strCmd = strCmd & " ORDER BY " & CheckOrderBy(strOrderBy)

                Using conCurrent As New SqlConnection(g_strConnectionString)
                    conCurrent.Open()
                    Using cmdDb As New SqlCommand(strCmd, conCurrent)
                        cmdDb.CommandTimeout = 60
                        cmdDb.Parameters.AddRange(aspParams)
                        Using adaDb As New SqlDataAdapter(cmdDb)
                            dtPosPriceBreak = New clsDtPosPriceBreak
                            adaDb.Fill(dtPosPriceBreak)
                        End Using
                    End Using

                    conCurrent.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try

            GetDataTableLikeSort = dtPosPriceBreak
        End Using
    End Function

    ''' <summary>
    ''' Returns the rows whose PriceBreakID equals the given Guid, as a table. The table is empty
    ''' when none match.
    ''' </summary>
    Friend Shared Function GetDataTable(guidPriceBreakID As Guid) As clsDtPosPriceBreak
        Using objPerformanceTrace = New modPerformance.TraceObject()
            Dim dtPosPriceBreak As clsDtPosPriceBreak

            Try
                Const strCmd As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" _
                    & " FROM [PosPriceBreak]" _
                    & " WHERE [PriceBreakID] = @PriceBreakID"

                Using conCurrent As New SqlConnection(g_strConnectionString)
                    conCurrent.Open()
                    Using cmdDb As New SqlCommand(strCmd, conCurrent)
                        cmdDb.CommandTimeout = 60
                        ' The Guid value makes AddWithValue type @PriceBreakID as
                        ' UniqueIdentifier.
                        cmdDb.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)
                        Using adaDb As New SqlDataAdapter(cmdDb)
                            dtPosPriceBreak = New clsDtPosPriceBreak
                            adaDb.Fill(dtPosPriceBreak)
                        End Using
                    End Using

                    conCurrent.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try

            GetDataTable = dtPosPriceBreak
        End Using
    End Function

    ''' <summary>
    ''' Filters on PriceBreakID and sorts by the checked ORDER BY text. Here the sort order shows
    ''' only when more than one row shares the ID.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, guidPriceBreakID As Guid) As clsDtPosPriceBreak
        Using objPerformanceTrace = New modPerformance.TraceObject()
            Dim dtPosPriceBreak As clsDtPosPriceBreak

            Try
                ' WHERE comes before ORDER BY. CheckOrderBy is evaluated as this string is built,
                ' so invalid sort text throws before the connection is opened.
                Dim strCmd As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" _
                    & " FROM [PosPriceBreak]" _
                    & " WHERE [PriceBreakID] = @PriceBreakID" _
                    & " ORDER BY " & CheckOrderBy(strOrderBy)

                Using conCurrent As New SqlConnection(g_strConnectionString)
                    conCurrent.Open()
                    Using cmdDb As New SqlCommand(strCmd, conCurrent)
                        cmdDb.CommandTimeout = 60
                        cmdDb.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)
                        Using adaDb As New SqlDataAdapter(cmdDb)
                            dtPosPriceBreak = New clsDtPosPriceBreak
                            adaDb.Fill(dtPosPriceBreak)
                        End Using
                    End Using

                    conCurrent.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try

            GetDataTableSort = dtPosPriceBreak
        End Using
    End Function

#End Region

#End Region

End Class
