' Reads rows of the ProductBarcodes table, always selecting the same four columns, and returns
' them as a single typed row, a typed table or a typed data set. Each method builds one SELECT and
' runs it through a SqlDataAdapter on the connection it is given, with a 60-second timeout. Any
' failure other than a thread abort is rewrapped in an ApplicationException that keeps the
' original as its inner exception. Filters come either from two fixed key arguments bound with
' AddWithValue, or from SqlParameter objects built by the caller, whose names double as column
' names and are joined with AND. Sort variants append an ORDER BY clause that must first pass
' CheckedOrderBy, and Like variants compare string values with LIKE rather than =.
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbProductBarcodes

    ''' <summary>
    ''' Guards the only caller-supplied text that is concatenated into SQL unparameterised. It
    ''' allows comma-separated column names, plain or bracketed and optionally dotted, each
    ''' optionally followed by ASC or DESC.
    ''' "[fldProductAltSupplier] DESC, fldProductCode" passes, while any quote, semicolon, dash or
    ''' parenthesis is rejected.
    ''' </summary>
    Private Shared Function CheckedOrderBy(strOrderBy As String) As String
        ' An empty or Nothing order gives (SELECT NULL), a sort in no set order.
        If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
        ' If() only keeps IsMatch from receiving Nothing.
        If Not Regex.IsMatch(If(strOrderBy, ""), "^\s*(?:(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?:ASC|DESC))?\s*(?:,\s*|$))*$", RegexOptions.IgnoreCase) Then
            ' Reached when any part of the text falls outside the pattern: "fldProductCode DESC,
            ' dbo.[Alt Code]" matches, but "fldProductCode; DELETE" fails at the semicolon. Every
            ' caller runs this inside its own Try, so the exception reaches the caller's caller
            ' wrapped in that method's ApplicationException, with this message appended.
            Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        End If
        ' Text that passes is returned exactly as given, surrounding spaces included. A string of
        ' only spaces also passes, because the pattern lets the item group repeat zero times
        ' before the end anchor.
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Returns the first row whose columns equal every supplied parameter, or Nothing when none
    ''' match. With no parameters the WHERE clause is left out, so the first row of the whole table
    ''' comes back. There is no ORDER BY, so when several rows match, which one counts as first is
    ''' up to the server.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDrProductBarcodes
        ' miTrace spans the whole call, so both exception handlers can pass to it, and it is
        ' disposed only after the return value has been settled.
        Using miTrace As New TraceObject
            Dim drReturnRow As clsDrProductBarcodes = Nothing

            Try
                ' Collects one condition per parameter; they are joined with AND after the loop.
                Dim aslFilters As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                For Each sprParam As SqlClient.SqlParameter In aspParams
                    Select Case True
                        ' Select Case True runs the first Case whose expression is True. A name
                        ' without the leading @ falls to Case Else and stops the whole call before
                        ' any SQL is sent.
                        Case sprParam.ParameterName.StartsWith("@")
                            ' Correct
                        Case Else
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprParam.ParameterName)
                    End Select
                    ' Trim removes @ from both ends to form the column name, so "@fldProductCode"
                    ' yields "[fldProductCode] = @fldProductCode". The name goes into the SQL text
                    ' as written, so it must match a column of ProductBarcodes or the server
                    ' rejects the query.
                    aslFilters.Add("[" & sprParam.ParameterName.Trim("@"c) & "] = " & sprParam.ParameterName)
                Next
                If aslFilters.Count > 0 Then
                    ' Two parameters, @fldProductCode and @fldProductAltSupplier, give "... FROM
                    ' [ProductBarcodes] WHERE [fldProductCode] = @fldProductCode AND
                    ' [fldProductAltSupplier] = @fldProductAltSupplier".
                    strSQL &= " WHERE " & Join(aslFilters.ToArray, " AND ")
                End If
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    ' CommandTimeout is measured in seconds; 60 doubles the SqlCommand default of
                    ' 30.
                    scmCommand.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached, not copies. ADO.NET
                    ' refuses a parameter that still belongs to another command's collection, so
                    ' each call needs fresh parameter objects.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Using dt As New clsDtProductBarcodes
                            ' Fill opens the connection if it is closed and closes it again
                            ' afterwards. An already open connection is left open, so the caller
                            ' may pass either.
                            sdaAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                ' Only the first row is kept and any further matches are dropped.
                                ' dt itself is disposed when its Using block ends.
                                drReturnRow = dt.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is only reported to miTrace and rethrown with a bare Throw, which
                ' keeps its stack trace; it is not wrapped like other errors.
                miTrace.Exception(ex)
                Throw

            Catch ex As Exception
                miTrace.Exception(ex)
                ' Every other failure is rewrapped here, with the method name and the original
                ' message, and the original is kept as InnerException. That includes the
                ' ApplicationException from the @ check, a SQL error or a closed-connection error.
                Throw New ApplicationException("clsDbProductBarcodes.GetDataRow: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

            ' Nothing here means that no row matched, so callers must test for it before reading
            ' any column.
            Return drReturnRow
        End Using
    End Function
    ''' <summary>
    ''' Works like the parameter form of GetDataRow, except that string-valued parameters are
    ''' matched with LIKE, so the caller's value carries any % or _ wildcards.
    ''' </summary>
    Friend Shared Function GetDataRowLike(scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDrProductBarcodes
        Using miTrace As New TraceObject
            Dim drReturnRow As clsDrProductBarcodes = Nothing

            Try
                Dim aslFilters As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                For Each sprParam As SqlClient.SqlParameter In aspParams
                    Select Case True
                        Case sprParam.ParameterName.StartsWith("@")
                            ' Correct
                        Case Else
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprParam.ParameterName)
                    End Select
                    ' Only the runtime type of Value decides the operator. "AB%" for
                    ' @fldProductCode gives "[fldProductCode] LIKE @fldProductCode" and matches
                    ' codes starting with AB, while a Long, DBNull or Nothing value falls to the =
                    ' branch. A string with no wildcard acts as an exact match.
                    If TypeOf sprParam.Value Is String Then
                        aslFilters.Add("[" & sprParam.ParameterName.Trim("@"c) & "] LIKE " & sprParam.ParameterName)
                    Else
                        aslFilters.Add("[" & sprParam.ParameterName.Trim("@"c) & "] = " & sprParam.ParameterName)
                    End If
                Next
                If aslFilters.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslFilters.ToArray, " AND ")
                End If
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Using dt As New clsDtProductBarcodes
                            sdaAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                ' With wildcards, several rows can easily match; as in GetDataRow,
                                ' only the first one returned by the server is kept.
                                drReturnRow = dt.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                miTrace.Exception(ex)
                Throw

            Catch ex As Exception
                miTrace.Exception(ex)
                ' The message names GetDataRow rather than GetDataRowLike, so a search of the
                ' message text finds failures from both methods under one name.
                Throw New ApplicationException("clsDbProductBarcodes.GetDataRow: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

            Return drReturnRow
        End Using
    End Function

    ''' <summary>
    ''' Looks up one row by the two-column key fldProductCode and fldProductAltBarcodes, with both
    ''' conditions fixed in the SQL text. AddWithValue infers the SQL types from the arguments:
    ''' NVarChar for the String and BigInt for the Long.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection, strfldProductCode As String, lngfldProductAltBarcodes As Long) As clsDrProductBarcodes
        Using miTrace As New TraceObject
            Dim drReturnRow As clsDrProductBarcodes = Nothing

            Try
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                    scmCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Using dt As New clsDtProductBarcodes
                            sdaAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                ' If the key matches more than one row, only the first is
                                ' returned; no match leaves drReturnRow as Nothing.
                                drReturnRow = dt.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                miTrace.Exception(ex)
                Throw

            Catch ex As Exception
                miTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataRow: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

            Return drReturnRow
        End Using
    End Function

    ''' <summary>
    ''' Reads the whole table, with no filter and no defined row order.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlClient.SqlConnection) As clsDtProductBarcodes
        Using miTrace As New TraceObject
            Dim dtReturnTable As clsDtProductBarcodes

            Try
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        ' Unlike the GetDataRow methods, the table is created outside any Using
                        ' and returned, so the caller owns it and is responsible for disposing it.
                        dtReturnTable = New clsDtProductBarcodes
                        sdaAdapter.Fill(dtReturnTable)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                miTrace.Exception(ex)
                Throw

            Catch ex As Exception
                miTrace.Exception(ex)
                ' A table-returning call only ever ends with a filled table or an exception;
                ' dtReturnTable is never returned unassigned.
                Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

            Return dtReturnTable
        End Using
    End Function

    ''' <summary>
    ''' Returns the whole table sorted by strOrderBy; an empty or Nothing order leaves the rows in
    ''' no set order.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlClient.SqlConnection) As clsDtProductBarcodes
        Using miTrace As New TraceObject
            Dim dtReturnTable As clsDtProductBarcodes

            Try
                ' CheckedOrderBy runs inside the Try before any command exists, so a rejected
                ' order never reaches the server and comes back wrapped under the GetDataTable
                ' name.
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        dtReturnTable = New clsDtProductBarcodes
                        sdaAdapter.Fill(dtReturnTable)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                miTrace.Exception(ex)
                Throw

            Catch ex As Exception
                miTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

            Return dtReturnTable
        End Using
    End Function

    ''' <summary>
    ''' Returns every row that equals all the supplied parameters, joined with AND; with no
    ''' parameters the whole table comes back.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductBarcodes
        Using miTrace As New TraceObject
            Dim dtReturnTable As clsDtProductBarcodes

            Try
                Dim aslFilters As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                For Each sprParam As SqlClient.SqlParameter In aspParams
                    Select Case True
                        Case sprParam.ParameterName.StartsWith("@")
                            ' Correct
                        Case Else
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprParam.ParameterName)
                    End Select
                    ' The order of the parameters only sets the order of conditions in the WHERE
                    ' text and does not change which rows match.
                    aslFilters.Add("[" & sprParam.ParameterName.Trim("@"c) & "] = " & sprParam.ParameterName)
                Next
                If aslFilters.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslFilters.ToArray, " AND ")
                End If
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        dtReturnTable = New clsDtProductBarcodes
                        sdaAdapter.Fill(dtReturnTable)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                miTrace.Exception(ex)
                Throw

            Catch ex As Exception
                miTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

            Return dtReturnTable
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter of the parameter form of GetDataTable with the checked sort of
    ''' GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductBarcodes
        Using miTrace As New TraceObject
            Dim dtReturnTable As clsDtProductBarcodes

            Try
                Dim aslFilters As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                For Each sprParam As SqlClient.SqlParameter In aspParams
                    Select Case True
                        Case sprParam.ParameterName.StartsWith("@")
                            ' Correct
                        Case Else
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprParam.ParameterName)
                    End Select
                    aslFilters.Add("[" & sprParam.ParameterName.Trim("@"c) & "] = " & sprParam.ParameterName)
                Next
                If aslFilters.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslFilters.ToArray, " AND ")
                End If
                ' ORDER BY is appended only after the optional WHERE, since T-SQL requires that
                ' clause order. With no parameters the text becomes "... FROM [ProductBarcodes]
                ' ORDER BY " followed by the checked order.
                strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    ' The names in the SQL text come from these same objects, so every placeholder
                    ' in the text has a matching parameter to bind.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        dtReturnTable = New clsDtProductBarcodes
                        sdaAdapter.Fill(dtReturnTable)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                miTrace.Exception(ex)
                Throw

            Catch ex As Exception
                miTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

            Return dtReturnTable
        End Using
    End Function

    ''' <summary>
    ''' Like counterpart of the filtered GetDataTable: returns every matching row, with string
    ''' parameters compared using LIKE and all other values using =.
    ''' </summary>
    Friend Shared Function GetDataTableLike(scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductBarcodes
        Using miTrace As New TraceObject
            Dim dtReturnTable As clsDtProductBarcodes

            Try
                Dim aslFilters As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                For Each sprParam As SqlClient.SqlParameter In aspParams
                    Select Case True
                        Case sprParam.ParameterName.StartsWith("@")
                            ' Correct
                        Case Else
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprParam.ParameterName)
                    End Select
                    ' Mixed parameters are allowed: "%North%" for @fldProductAltSupplier and a
                    ' Long for @fldProductAltBarcodes give one LIKE test and one equality test,
                    ' joined with AND.
                    If TypeOf sprParam.Value Is String Then
                        aslFilters.Add("[" & sprParam.ParameterName.Trim("@"c) & "] LIKE " & sprParam.ParameterName)
                    Else
                        aslFilters.Add("[" & sprParam.ParameterName.Trim("@"c) & "] = " & sprParam.ParameterName)
                    End If
                Next
                If aslFilters.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslFilters.ToArray, " AND ")
                End If
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        dtReturnTable = New clsDtProductBarcodes
                        sdaAdapter.Fill(dtReturnTable)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                miTrace.Exception(ex)
                Throw

            Catch ex As Exception
                miTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

            Return dtReturnTable
        End Using
    End Function

    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductBarcodes
        Using miTrace As New TraceObject
            Dim dtReturnTable As clsDtProductBarcodes

            Try
                Dim aslFilters As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                For Each sprParam As SqlClient.SqlParameter In aspParams
                    Select Case True
                        Case sprParam.ParameterName.StartsWith("@")
                            ' Correct
                        Case Else
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprParam.ParameterName)
                    End Select
                    If TypeOf sprParam.Value Is String Then
                        aslFilters.Add("[" & sprParam.ParameterName.Trim("@"c) & "] LIKE " & sprParam.ParameterName)
                    Else
                        aslFilters.Add("[" & sprParam.ParameterName.Trim("@"c) & "] = " & sprParam.ParameterName)
                    End If
                Next
                If aslFilters.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslFilters.ToArray, " AND ")
                End If
                ' The sort is checked only after the filter loop, so a parameter missing its @ is
                ' reported before an invalid order would be.
                strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        dtReturnTable = New clsDtProductBarcodes
                        sdaAdapter.Fill(dtReturnTable)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                miTrace.Exception(ex)
                Throw

            Catch ex As Exception
                miTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

            Return dtReturnTable
        End Using
    End Function

    ''' <summary>
    ''' Returns the rows for the two-column key as a table rather than a single row, so the caller
    ''' sees every match, zero or more.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlClient.SqlConnection, strfldProductCode As String, lngfldProductAltBarcodes As Long) As clsDtProductBarcodes
        Using miTrace As New TraceObject
            Dim dtReturnTable As clsDtProductBarcodes

            Try
                ' Same fixed WHERE text as the key form of GetDataRow; the two placeholder names
                ' must stay identical to the AddWithValue names below.
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                    scmCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        dtReturnTable = New clsDtProductBarcodes
                        sdaAdapter.Fill(dtReturnTable)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                miTrace.Exception(ex)
                Throw

            Catch ex As Exception
                miTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

            Return dtReturnTable
        End Using
    End Function

    ''' <summary>
    ''' Key lookup with a checked sort. The fixed WHERE text comes first, so the ORDER BY can be
    ''' appended to the same string.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, strfldProductCode As String, lngfldProductAltBarcodes As Long) As clsDtProductBarcodes
        Using miTrace As New TraceObject
            Dim dtReturnTable As clsDtProductBarcodes

            Try
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                    scmCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        dtReturnTable = New clsDtProductBarcodes
                        sdaAdapter.Fill(dtReturnTable)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                miTrace.Exception(ex)
                Throw

            Catch ex As Exception
                miTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

            Return dtReturnTable
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole table into a new clsDsProductBarcodes, so callers that work with a data set
    ''' get the same rows as from GetDataTable.
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection) As clsDsProductBarcodes
        Using miTrace As New TraceObject
            Dim dsReturnSet As clsDsProductBarcodes

            Try
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        dsReturnSet = New clsDsProductBarcodes
                        ' Fill loads the rows into the set's table named ProductBarcodes and
                        ' creates that table if the set has none by that name.
                        sdaAdapter.Fill(dsReturnSet, "ProductBarcodes")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                miTrace.Exception(ex)
                Throw

            Catch ex As Exception
                miTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

            Return dsReturnSet
        End Using
    End Function

    ''' <summary>
    ''' Whole-table data set, sorted by an order that must first pass CheckedOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlClient.SqlConnection) As clsDsProductBarcodes
        Using miTrace As New TraceObject
            Dim dsReturnSet As clsDsProductBarcodes

            Try
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        dsReturnSet = New clsDsProductBarcodes
                        ' The sorted rows keep the server's order as they are added to the
                        ' ProductBarcodes table of the set.
                        sdaAdapter.Fill(dsReturnSet, "ProductBarcodes")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                miTrace.Exception(ex)
                Throw

            Catch ex As Exception
                miTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

            Return dsReturnSet
        End Using
    End Function


    ''' <summary>
    ''' Filtered data set that uses the same equality conditions as the parameter form of
    ''' GetDataTable; with no parameters every row is loaded.
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductBarcodes
        Using miTrace As New TraceObject
            Dim dsReturnSet As clsDsProductBarcodes

            Try
                Dim aslFilters As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"
                For Each sprParam As SqlClient.SqlParameter In aspParams
                    Select Case True
                        Case sprParam.ParameterName.StartsWith("@")
                            ' Correct
                        Case Else
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprParam.ParameterName)
                    End Select
                    aslFilters.Add("[" & sprParam.ParameterName.Trim("@"c) & "] = " & sprParam.ParameterName)
                Next
                If aslFilters.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslFilters.ToArray, " AND ")
                End If
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        dsReturnSet = New clsDsProductBarcodes
                        ' The set is created only after the command is built, and it is returned
                        ' to the caller, who owns it.
                        sdaAdapter.Fill(dsReturnSet, "ProductBarcodes")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                miTrace.Exception(ex)
                Throw

            Catch ex As Exception
                miTrace.Exception(ex)
                ' Errors from any step, including the @ check, arrive wrapped under the GetDataSet
                ' name with the original kept as InnerException.
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

            Return dsReturnSet
        End Using
    End Function


End Class
