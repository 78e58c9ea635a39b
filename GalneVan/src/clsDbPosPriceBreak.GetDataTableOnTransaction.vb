' Reads rows of the PosPriceBreak table over a connection and optional transaction that the caller
' supplies, and returns them either as a clsDtPosPriceBreak table or inside a clsDsPosPriceBreak
' dataset. Every reader selects the same twelve columns. It then narrows them by one PriceBreakID
' value, or by a list of SqlParameter objects whose names also serve as column names, joined with
' AND. The Like variants switch string-valued parameters from equality to LIKE, and the Sort
' variants append an ORDER BY that first passes through CheckPosPriceBreakOrderBy. No state is
' shared between calls, and every failure is handed to the method's TraceObject before it is
' rethrown.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Partial Public NotInheritable Class clsDbPosPriceBreak
    ''' <summary>
    ''' Shared by every Sort variant. Its result is concatenated straight after " ORDER BY ", so it
    ''' must return a complete sort list on its own.
    ''' </summary>
    Private Shared Function CheckPosPriceBreakOrderBy(ByVal strOrderBy As String) As String
        ' A null, empty or blank sort string falls back to the key column, without the character check.
        If String.IsNullOrWhiteSpace(strOrderBy) Then
            Return "[PriceBreakID]"
        End If
        ' Only the shared pattern g_strOrderByListPattern decides which non-blank strings may
        ' become part of the SQL text; the string is never passed as a parameter.
        If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            ' This is thrown inside each caller's Try, so the caller's general Catch wraps it
            ' again. The final message reads "...Error retrieving data from table "PosPriceBreak":
            ' Invalid ORDER BY clause: ..." and keeps this exception as InnerException.
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' An accepted string is returned exactly as given, with no trimming or bracketing added.
        Return strOrderBy
    End Function
    ''' <summary>
    ''' Filters by equality on each supplied parameter. Calling it with only the connection and
    ''' transaction passes an empty array, which adds no WHERE and returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataTable(
            ByVal scConnection As SqlConnection,
            ByVal stTransaction As SqlTransaction,
            ParamArray ByVal aspParams() As SqlParameter) _
            As clsDtPosPriceBreak
        ' The trace object spans the entire call and is disposed on every exit path, including
        ' both rethrows below.
        Using t As New TraceObject
            Try
                ' Setup query with given columns and given WHERE parameters
                Dim aWhereClauses As New List(Of String)
                ' Fill matches these result columns to the returned table's columns by name, so
                ' the names here and in clsDtPosPriceBreak must stay in step.
                Dim sSelect As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

                ' Each parameter contributes one clause. The parameter name is used twice:
                ' stripped of '@' as the column, and unchanged as the placeholder.
                For Each spParam In aspParams
                    ' Without the leading '@' the placeholder would not be a SQL Server variable,
                    ' so a badly named parameter is rejected before any SQL is built. The
                    ' exception is then wrapped by the general Catch.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Example: a parameter named "@Grade" becomes "[Grade] = @Grade". Trim removes
                    ' '@' characters from both ends, so "@@Grade" also yields "[Grade]" but keeps
                    ' "@@Grade" as the placeholder.
                    aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With two parameters, "@CategoryID" and "@Active", the query ends in " WHERE
                ' [CategoryID] = @CategoryID AND [Active] = @Active", and a row must satisfy both.
                If aWhereClauses.Count > 0 Then
                    sSelect &= " WHERE " & Join(aWhereClauses.ToArray, " AND ")
                End If

                ' When the connection has a pending local transaction, stTransaction must be that
                ' transaction or execution fails. Nothing is accepted only when no transaction is
                ' open.
                Using scCommand As New SqlCommand(sSelect, scConnection, stTransaction)
                    ' This raises the command's time limit to 60 seconds from the library default
                    ' of 30.
                    scCommand.CommandTimeout = 60

                    ' The same SqlParameter objects are attached here. A SqlParameter can belong
                    ' to only one command's collection, so each call needs objects not already
                    ' added elsewhere.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dtRet As New clsDtPosPriceBreak
                        ' Fill opens a closed connection and closes it again afterwards, but
                        ' leaves an already open one open. A query with no matching rows yields an
                        ' empty table, not Nothing.
                        daAdapter.Fill(dtRet)
                        Return dtRet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same filtering as the ParamArray GetDataTable, plus a caller-chosen sort order. Passing
    ''' Nothing or "" for strOrderBy sorts by [PriceBreakID].
    ''' </summary>
    Friend Shared Function GetDataTableSort(
            ByVal strOrderBy As String,
            ByVal scConnection As SqlConnection,
            ByVal stTransaction As SqlTransaction,
            ParamArray ByVal aspParams() As SqlParameter) _
            As clsDtPosPriceBreak
        Using t As New TraceObject
            Try
                ' Setup query with given columns and given WHERE parameters
                Dim aWhereClauses As New List(Of String)
                Dim sSelect As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

                ' The WHERE clauses are built exactly as in GetDataTable, so the same '@' rule and
                ' AND joining apply.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aWhereClauses.Count > 0 Then
                    sSelect &= " WHERE " & Join(aWhereClauses.ToArray, " AND ")
                End If
                ' ORDER BY has to follow the WHERE clause in SQL, so it is appended last. Example:
                ' strOrderBy "" produces "... WHERE [Grade] = @Grade ORDER BY [PriceBreakID]".
                sSelect &= " ORDER BY " & CheckPosPriceBreakOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(sSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' The parameters are bound only after the full text, including the sort, has
                    ' been built; a rejected sort string therefore never reaches the command.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dtRet As New clsDtPosPriceBreak
                        daAdapter.Fill(dtRet)
                        Return dtRet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Matches string-valued parameters with LIKE and all other parameters with equality. The
    ''' caller supplies any wildcards inside the value itself.
    ''' </summary>
    Friend Shared Function GetDataTableLike(
            ByVal scConnection As SqlConnection,
            ByVal stTransaction As SqlTransaction,
            ParamArray ByVal aspParams() As SqlParameter) _
            As clsDtPosPriceBreak
        Using t As New TraceObject
            Try
                ' Setup query with given columns and given WHERE parameters
                Dim aWhereClauses As New List(Of String)
                Dim sSelect As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The decision uses the runtime type of Value. DBNull, Nothing, Guid, dates
                    ' and numbers all fall to the equality branch.
                    If TypeOf spParam.Value Is String Then
                        ' Example: "@Name" with value "Bulk%" gives "[Name] LIKE @Name" and
                        ' matches names starting with "Bulk". A value without % or _ behaves like
                        ' an exact match.
                        aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aWhereClauses.Count > 0 Then
                    sSelect &= " WHERE " & Join(aWhereClauses.ToArray, " AND ")
                End If

                ' Apart from the LIKE choice above, command setup, parameter binding and filling
                ' follow GetDataTable.
                Using scCommand As New SqlCommand(sSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dtRet As New clsDtPosPriceBreak
                        daAdapter.Fill(dtRet)
                        Return dtRet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Combines the LIKE filtering of GetDataTableLike with the validated ORDER BY of
    ''' GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(
            ByVal strOrderBy As String,
            ByVal scConnection As SqlConnection,
            ByVal stTransaction As SqlTransaction,
            ParamArray ByVal aspParams() As SqlParameter) _
            As clsDtPosPriceBreak
        Using t As New TraceObject
            Try
                ' Setup query with given columns and given WHERE parameters
                Dim aWhereClauses As New List(Of String)
                Dim sSelect As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The same per-parameter choice applies here: a String value uses LIKE, and
                    ' anything else uses "=".
                    If TypeOf spParam.Value Is String Then
                        aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aWhereClauses.Count > 0 Then
                    sSelect &= " WHERE " & Join(aWhereClauses.ToArray, " AND ")
                End If
                ' The sort is validated after every clause has been built. An invalid order string
                ' therefore fails even when the filters were valid, and that failure is wrapped by
                ' the general Catch.
                sSelect &= " ORDER BY " & CheckPosPriceBreakOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(sSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' All parameters, whether used with LIKE or "=", are bound the same way; only
                    ' the SQL operator differs.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dtRet As New clsDtPosPriceBreak
                        daAdapter.Fill(dtRet)
                        Return dtRet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Looks up rows by a single PriceBreakID. A Guid argument selects this overload over the
    ''' ParamArray one. An ID with no row returns an empty table.
    ''' </summary>
    Friend Shared Function GetDataTable(
            ByVal scConnection As SqlConnection,
            ByVal stTransaction As SqlTransaction,
            ByVal guidPriceBreakID As Guid) _
            As clsDtPosPriceBreak
        Using t As New TraceObject
            ' Here the query text is fixed and the only placeholder is @PriceBreakID, so no '@'
            ' check or clause building is needed.
            Try
                ' Setup query with given columns and given WHERE parameters
                Dim sSelect As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID"

                Using scCommand As New SqlCommand(sSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the Guid, which is uniqueidentifier.
                    ' The parameter is created here rather than supplied by the caller, so the
                    ' one-collection rule does not affect callers.
                    scCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dtRet As New clsDtPosPriceBreak
                        daAdapter.Fill(dtRet)
                        Return dtRet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same single-ID lookup with a validated ORDER BY appended. The sort only changes anything if
    ''' more than one row shares the ID.
    ''' </summary>
    Friend Shared Function GetDataTableSort(
            ByVal strOrderBy As String,
            ByVal scConnection As SqlConnection,
            ByVal stTransaction As SqlTransaction,
            ByVal guidPriceBreakID As Guid) _
            As clsDtPosPriceBreak
        Using t As New TraceObject
            ' The sort string is checked while the query text below is built, inside this Try, so
            ' a rejected string is logged and wrapped like any other failure.
            Try
                ' Setup query with given columns and given WHERE parameters
                Dim sSelect As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID ORDER BY " & CheckPosPriceBreakOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(sSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' The ID binds to the @PriceBreakID placeholder that is fixed in the query
                    ' text.
                    scCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dtRet As New clsDtPosPriceBreak
                        daAdapter.Fill(dtRet)
                        Return dtRet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Loads the whole table, unfiltered, into a new clsDsPosPriceBreak. A call with only a
    ''' connection and transaction resolves to this overload rather than the ParamArray one.
    ''' </summary>
    Friend Shared Function GetDataSet(
            ByVal scConnection As SqlConnection,
            ByVal stTransaction As SqlTransaction) _
            As clsDsPosPriceBreak
        Using t As New TraceObject
            Try
                ' There is no WHERE clause, so every row of PosPriceBreak is read.
                Dim sSelect As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

                Using scCommand As New SqlCommand(sSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dsRet As New clsDsPosPriceBreak
                        ' Rows go into the dataset table named "PosPriceBreak". Code reading the
                        ' result must use that name, because Fill would otherwise use its default
                        ' table name.
                        daAdapter.Fill(dsRet, "PosPriceBreak")
                        Return dsRet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                ' The dataset readers report failures with their own method name in the wrapped
                ' message.
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Loads the whole table in the order given by strOrderBy. A blank sort string falls back to
    ''' [PriceBreakID].
    ''' </summary>
    Friend Shared Function GetDataSetSort(
            ByVal strOrderBy As String,
            ByVal scConnection As SqlConnection,
            ByVal stTransaction As SqlTransaction) _
            As clsDsPosPriceBreak
        Using t As New TraceObject
            Try
                ' Validation runs while this string is built. An invalid sort throws before any
                ' command exists and is wrapped by the general Catch.
                Dim sSelect As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak] ORDER BY " & CheckPosPriceBreakOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(sSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dsRet As New clsDsPosPriceBreak
                        ' Fill adds rows in the order the server returns them, so the dataset
                        ' table keeps the requested sort.
                        daAdapter.Fill(dsRet, "PosPriceBreak")
                        Return dsRet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' The dataset counterpart of the ParamArray GetDataTable. It builds the same equality clauses
    ''' but returns the rows inside a clsDsPosPriceBreak.
    ''' </summary>
    Friend Shared Function GetDataSet(
            ByVal scConnection As SqlConnection,
            ByVal stTransaction As SqlTransaction,
            ParamArray ByVal aspParams() As SqlParameter) _
            As clsDsPosPriceBreak
        Using t As New TraceObject
            Try
                ' Setup query with given columns and given WHERE parameters
                Dim aWhereClauses As New List(Of String)
                Dim sSelect As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

                ' Passing Nothing as the whole array, rather than no arguments, makes this loop
                ' fail. That failure is reported as a wrapped ApplicationException.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Each parameter contributes one clause: "@Active" becomes "[Active] =
                    ' @Active".
                    aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aWhereClauses.Count > 0 Then
                    sSelect &= " WHERE " & Join(aWhereClauses.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(sSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' Each SqlParameter object can be attached to only one command. After this
                    ' call the caller's objects belong to this command.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dsRet As New clsDsPosPriceBreak
                        ' As with the other dataset readers, rows land in the "PosPriceBreak"
                        ' table of the returned dataset.
                        daAdapter.Fill(dsRet, "PosPriceBreak")
                        Return dsRet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Equality filtering plus a validated sort, returned as a dataset.
    ''' </summary>
    Friend Shared Function GetDataSetSort(
            ByVal strOrderBy As String,
            ByVal scConnection As SqlConnection,
            ByVal stTransaction As SqlTransaction,
            ParamArray ByVal aspParams() As SqlParameter) _
            As clsDsPosPriceBreak
        Using t As New TraceObject
            Try
                ' Setup query with given columns and given WHERE parameters
                Dim aWhereClauses As New List(Of String)
                Dim sSelect As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aWhereClauses.Count > 0 Then
                    sSelect &= " WHERE " & Join(aWhereClauses.ToArray, " AND ")
                End If
                ' Example: strOrderBy Nothing with one "@TypeID" parameter gives "... WHERE
                ' [TypeID] = @TypeID ORDER BY [PriceBreakID]".
                sSelect &= " ORDER BY " & CheckPosPriceBreakOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(sSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dsRet As New clsDsPosPriceBreak
                        ' If the sort check fails, no command is created and no dataset is
                        ' returned; the caller receives only the wrapped exception.
                        daAdapter.Fill(dsRet, "PosPriceBreak")
                        Return dsRet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' The dataset counterpart of GetDataTableLike: String values match with LIKE, and other values
    ''' match with equality.
    ''' </summary>
    Friend Shared Function GetDataSetLike(
            ByVal scConnection As SqlConnection,
            ByVal stTransaction As SqlTransaction,
            ParamArray ByVal aspParams() As SqlParameter) _
            As clsDsPosPriceBreak
        Using t As New TraceObject
            Try
                ' Setup query with given columns and given WHERE parameters
                Dim aWhereClauses As New List(Of String)
                Dim sSelect As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' A parameter whose Value is a String, even an empty one, is compared with
                    ' LIKE. An empty pattern matches only empty column values.
                    If TypeOf spParam.Value Is String Then
                        aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aWhereClauses.Count > 0 Then
                    sSelect &= " WHERE " & Join(aWhereClauses.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(sSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' The same objects that decided LIKE versus "=" are bound here, so each
                    ' placeholder gets the value its clause expects.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dsRet As New clsDsPosPriceBreak
                        daAdapter.Fill(dsRet, "PosPriceBreak")
                        Return dsRet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' LIKE filtering plus a validated sort, returned as a dataset. Calling it with no parameters
    ''' returns every row in the requested order.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(
            ByVal strOrderBy As String,
            ByVal scConnection As SqlConnection,
            ByVal stTransaction As SqlTransaction,
            ParamArray ByVal aspParams() As SqlParameter) _
            As clsDsPosPriceBreak
        Using t As New TraceObject
            Try
                ' Setup query with given columns and given WHERE parameters
                Dim aWhereClauses As New List(Of String)
                Dim sSelect As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' As in GetDataSetLike, the runtime type of each parameter's Value chooses
                    ' between LIKE and "=".
                    If TypeOf spParam.Value Is String Then
                        aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aWhereClauses.Count > 0 Then
                    sSelect &= " WHERE " & Join(aWhereClauses.ToArray, " AND ")
                End If
                ' The ORDER BY is appended only after all WHERE clauses are joined, because SQL
                ' requires that order.
                sSelect &= " ORDER BY " & CheckPosPriceBreakOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(sSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' After binding, the command holds the caller's SqlParameter objects, so the
                    ' one-collection rule applies on every call.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dsRet As New clsDsPosPriceBreak
                        daAdapter.Fill(dsRet, "PosPriceBreak")
                        Return dsRet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' The single-ID lookup returned as a dataset. Its "PosPriceBreak" table holds any rows with
    ''' that PriceBreakID, and is empty when there are none.
    ''' </summary>
    Friend Shared Function GetDataSet(
            ByVal scConnection As SqlConnection,
            ByVal stTransaction As SqlTransaction,
            ByVal guidPriceBreakID As Guid) _
            As clsDsPosPriceBreak
        Using t As New TraceObject
            Try
                ' Setup query with given columns and given WHERE parameters
                Dim sSelect As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID"

                Using scCommand As New SqlCommand(sSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' The Guid is bound as a uniqueidentifier, matching the @PriceBreakID
                    ' placeholder in the fixed query text.
                    scCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dsRet As New clsDsPosPriceBreak
                        ' A missing ID still returns a dataset, whose "PosPriceBreak" table has no
                        ' rows.
                        daAdapter.Fill(dsRet, "PosPriceBreak")
                        Return dsRet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function
End Class
