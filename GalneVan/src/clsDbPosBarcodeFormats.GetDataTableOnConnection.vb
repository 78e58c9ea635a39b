Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.Collections.Generic


Partial Public NotInheritable Class clsDbPosBarcodeFormats

#Region " Select¦Retrieve Methods "

#Region "GetDataRow"

    '''<summary>
    '''Retrieves the first occurrence of a row as a clsDrPosBarcodeFormats object from the PosBarcodeFormats table.
    '''</summary>
    '''<param name="scConnection">The SQLConnection instance used for database connection.</param>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPosBarcodeFormats
        ' The trace object spans the whole call and receives any exception before it leaves the
        ' method.
        Using tmr As New TraceObject()
            Dim drTarget As clsDrPosBarcodeFormats = Nothing      'row to return
            Try
                Dim strSQL As String = "SELECT [ID], " &
                  "[PrefixMatch], " &
                  "[DataFormat] " &
                  "FROM [PosBarcodeFormats]"

                Using scrCommand As New SqlCommand(strSQL, scConnection)
                    ' This is 60 seconds, double the SqlCommand default of 30.
                    scrCommand.CommandTimeout = 60
                    ' Fill opens the connection if it is closed and closes it again afterwards. A
                    ' connection that is already open is left open.
                    Using sdaAdapter As New SqlDataAdapter(scrCommand)

                        Using dtTable As New clsDtPosBarcodeFormats

                            'Do the query and fill the table
                            sdaAdapter.Fill(dtTable)
                            ' Without an ORDER BY, the query does not fix which row SQL Server
                            ' returns first. When the table is empty, drTarget stays Nothing. The
                            ' cast relies on clsDtPosBarcodeFormats creating
                            ' clsDrPosBarcodeFormats rows.
                            If dtTable.Rows.Count > 0 Then drTarget = CType(dtTable.Rows(0), clsDrPosBarcodeFormats)

                        End Using   'dtTable
                    End Using       'sdaAdapter
                End Using           'scrCommand

            Catch stx As System.Threading.ThreadAbortException
                ' ThreadAbortException is rethrown unchanged so callers still see the abort. The
                ' runtime raises it again at the end of any catch block anyway, so wrapping it
                ' would not stop it.
                tmr.Exception(stx)
                Throw

            Catch ex As Exception
                ' Every other failure reaches the caller as an ApplicationException, with the
                ' original failure as InnerException. This includes the '@' check and the ORDER BY
                ' check, so an ArgumentException from those arrives wrapped.
                tmr.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.GetDataRow: " &
                  "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            ' This is Nothing when the table had no rows.
            Return drTarget
        End Using
    End Function

    '''<summary>
    '''Retrieves the first occurrence of a row as a clsDrPosBarcodeFormats object from the PosBarcodeFormats table.
    '''</summary>
    '''<param name="scConnection">The SQLConnection instance used for database connection.</param>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosBarcodeFormats
        Using tmr As New TraceObject()
            Dim drTarget As clsDrPosBarcodeFormats = Nothing      'row to return
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim astrParamStmts As New List(Of String)

                strSQL = "SELECT [ID], " &
                  "[PrefixMatch], " &
                  "[DataFormat] " &
                  "FROM [PosBarcodeFormats]"

                'Add parameter statements (key matching)
                For Each spParam In aspParams
                    ' Names without the leading '@' are refused before anything is sent to the
                    ' server. The exception is wrapped by the catch below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Each parameter name doubles as a column name, so "@PrefixMatch" becomes
                        ' "[PrefixMatch] = @PrefixMatch". Trim removes every leading and trailing
                        ' '@', and the rest must name a column of PosBarcodeFormats or the query
                        ' fails when it runs.
                        astrParamStmts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Several parameters are joined with AND, so a row must satisfy all of them. With
                ' no parameters there is no WHERE clause and every row is read, so the first row
                ' of the whole table comes back.
                If astrParamStmts.Count > 0 Then strSQL &= " WHERE " & Join(astrParamStmts.ToArray(), " AND ")

                ' AddRange takes the caller's own SqlParameter objects, and ADO.NET rejects a
                ' parameter that already belongs to another command's collection, so callers
                ' should pass new instances on each call.
                Using scrCommand As New SqlCommand(strSQL, scConnection)
                    scrCommand.CommandTimeout = 60

                    'Add parameters
                    scrCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scrCommand)

                        Using dtTable As New clsDtPosBarcodeFormats

                            'Do the query and fill the table
                            sdaAdapter.Fill(dtTable)
                            ' The first matching row is returned, or Nothing when no row matches.
                            ' With several matches, the query does not fix which one comes first.
                            If dtTable.Rows.Count > 0 Then drTarget = CType(dtTable.Rows(0), clsDrPosBarcodeFormats)

                        End Using   'dtTable
                    End Using       'sdaAdapter
                End Using           'scrCommand

            Catch stx As System.Threading.ThreadAbortException
                tmr.Exception(stx)
                Throw

            Catch ex As Exception
                tmr.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.GetDataRow: " &
                  "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return drTarget
        End Using
    End Function

    '''<summary>
    '''Retrieves the first occurrence of a row as a clsDrPosBarcodeFormats object from the PosBarcodeFormats table.
    '''</summary>
    '''<param name="scConnection">The SQLConnection instance used for database connection.</param>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosBarcodeFormats
        Using tmr As New TraceObject()
            Dim drTarget As clsDrPosBarcodeFormats = Nothing      'row to return
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim astrParamStmts As New List(Of String)

                strSQL = "SELECT [ID], " &
                  "[PrefixMatch], " &
                  "[DataFormat] " &
                  "FROM [PosBarcodeFormats]"

                'Add parameter statements (key matching)
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        'Use LIKE for char/nchar/varchar/nvarchar/text/ntext data types instead of equals
                        If TypeOf (spParam.Value) Is String Then
                            ' Only a String Value switches to LIKE, so '%' and '_' in the value
                            ' act as wildcards. For example, a PrefixMatch value of "02%" matches
                            ' every prefix starting with "02". The test looks at the value's type,
                            ' not the column's, and Nothing or DBNull falls through to equals.
                            astrParamStmts.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            astrParamStmts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If astrParamStmts.Count > 0 Then strSQL &= " WHERE " & Join(astrParamStmts.ToArray(), " AND ")

                ' The caller's SqlParameter objects are added to this command, so they cannot be
                ' reused in another command.
                Using scrCommand As New SqlCommand(strSQL, scConnection)
                    scrCommand.CommandTimeout = 60

                    'Add parameters
                    scrCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scrCommand)

                        Using dtTable As New clsDtPosBarcodeFormats

                            'Do the query and fill the table
                            sdaAdapter.Fill(dtTable)
                            ' The first match, or Nothing when none matches. There is no ORDER BY
                            ' here, so with several matches the row returned is not fixed.
                            If dtTable.Rows.Count > 0 Then drTarget = CType(dtTable.Rows(0), clsDrPosBarcodeFormats)

                        End Using   'dtTable
                    End Using       'sdaAdapter
                End Using           'scrCommand

            Catch stx As System.Threading.ThreadAbortException
                tmr.Exception(stx)
                Throw

            Catch ex As Exception
                tmr.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.GetDataRow: " &
                  "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return drTarget
        End Using
    End Function

    '''<summary>
    '''Retrieves the row with the given ID as a clsDrPosBarcodeFormats object from the PosBarcodeFormats table.
    '''</summary>
    '''<param name="scConnection">The SQLConnection instance used for database connection.</param>
    '''<param name = "intID">The ID of the row to find.</param>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
      intID As Integer) As clsDrPosBarcodeFormats

        Using tmr As New TraceObject()
            Dim drTarget As clsDrPosBarcodeFormats = Nothing  'row to return

            Try
                Dim strSQL As String = "SELECT [ID], " &
                  "[PrefixMatch], " &
                  "[DataFormat] " &
                  "FROM [PosBarcodeFormats] " &
                  "WHERE [ID] = @ID"

                Using scrCommand As New SqlCommand(strSQL, scConnection)
                    scrCommand.CommandTimeout = 60
                    ' AddWithValue infers an int parameter from the Integer argument.
                    scrCommand.Parameters.AddWithValue("@ID", intID)

                    Using sdaAdapter As New SqlDataAdapter(scrCommand)

                        Using dtTable As New clsDtPosBarcodeFormats

                            'Do the query and fill the table
                            sdaAdapter.Fill(dtTable)
                            ' If no row has this ID, Nothing is returned.
                            If dtTable.Rows.Count > 0 Then drTarget = CType(dtTable.Rows(0), clsDrPosBarcodeFormats)

                        End Using   'dtTable
                    End Using       'sdaAdapter
                End Using           'scrCommand

            Catch stx As System.Threading.ThreadAbortException
                tmr.Exception(stx)
                Throw

            Catch ex As Exception
                tmr.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.GetDataRow: " &
                  "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return drTarget
        End Using
    End Function

#End Region 'GetDataRow()

#Region "GetDataTable"


    '''<summary>
    '''Retrieves all rows as a clsDtPosBarcodeFormats object from the PosBarcodeFormats table.
    '''</summary>
    '''<param name="scConnection">The SQLConnection instance used for database connection.</param>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) _
            As clsDtPosBarcodeFormats
        Using tmr As New TraceObject()
            Dim dtTarget As clsDtPosBarcodeFormats  'table to return

            Try
                Dim strSQL As String = "SELECT [ID], " &
                  "[PrefixMatch], " &
                  "[DataFormat] " &
                  "FROM [PosBarcodeFormats]"

                Using scrCommand As New SqlCommand(strSQL, scConnection)
                    scrCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scrCommand)

                        dtTarget = New clsDtPosBarcodeFormats

                        'Do the query and fill the table
                        sdaAdapter.Fill(dtTarget)

                    End Using       'sdaAdapter
                End Using           'scrCommand

            Catch stx As System.Threading.ThreadAbortException
                tmr.Exception(stx)
                Throw

            Catch ex As Exception
                tmr.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.GetDataTable: " &
                  "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            ' If no row is found, this is an empty table, not Nothing. Any failure has already
            ' thrown, so dtTarget is always assigned here.
            Return dtTarget
        End Using
    End Function

    '''<summary>
    '''Retrieves all rows as a clsDtPosBarcodeFormats object from the PosBarcodeFormats table, using the requested sort order.
    '''</summary>
    '''<param name="strOrderBy">The ORDER BY clause for the retrieve SQL statement (without the text "ORDER BY"). If an empty string is passed in, no sort order is applied.</param>
    '''<param name="scConnection">The SQLConnection instance used for database connection.</param>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ByVal scConnection As SqlConnection) _
            As clsDtPosBarcodeFormats
        Using tmr As New TraceObject()
            Dim dtTarget As clsDtPosBarcodeFormats  'table to return

            Try
                Dim strSQL As String = "SELECT [ID], " &
                  "[PrefixMatch], " &
                  "[DataFormat] " &
                  "FROM [PosBarcodeFormats]"

                ' In Visual Basic, Nothing compares equal to "", so a Nothing sort clause also
                ' means no ORDER BY.
                If strOrderBy <> "" Then
                    If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                        Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
                    End If
                    strSQL &= " ORDER BY " & strOrderBy
                End If

                Using scrCommand As New SqlCommand(strSQL, scConnection)
                    scrCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scrCommand)

                        dtTarget = New clsDtPosBarcodeFormats

                        'Do the query and fill the table
                        sdaAdapter.Fill(dtTarget)

                    End Using       'sdaAdapter
                End Using           'scrCommand

            Catch stx As System.Threading.ThreadAbortException
                tmr.Exception(stx)
                Throw

            Catch ex As Exception
                tmr.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.GetDataTable: " &
                  "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dtTarget
        End Using
    End Function


    '''<summary>
    '''Retrieves rows as a clsDtPosBarcodeFormats object from the PosBarcodeFormats table, using the requested parameters to match rows using equals.
    '''</summary>
    '''<param name="scConnection">The SQLConnection instance used for database connection.</param>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) _
            As clsDtPosBarcodeFormats
        Using tmr As New TraceObject()
            Dim dtTarget As clsDtPosBarcodeFormats  'table to return

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim astrParamStmts As New List(Of String)

                ' Each parameter name becomes a column name in brackets, as in "[ID] = @ID".
                ' Several parameters are joined with AND, and with none the whole table is read.
                strSQL = "SELECT [ID], " &
                  "[PrefixMatch], " &
                  "[DataFormat] " &
                  "FROM [PosBarcodeFormats]"

                'Add parameter statements (key matching)
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        astrParamStmts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrParamStmts.Count > 0 Then strSQL &= " WHERE " & Join(astrParamStmts.ToArray(), " AND ")

                Using scrCommand As New SqlCommand(strSQL, scConnection)
                    scrCommand.CommandTimeout = 60

                    'Add parameters
                    scrCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scrCommand)

                        dtTarget = New clsDtPosBarcodeFormats

                        'Do the query and fill the table
                        sdaAdapter.Fill(dtTarget)

                    End Using       'sdaAdapter
                End Using           'scrCommand

            Catch stx As System.Threading.ThreadAbortException
                tmr.Exception(stx)
                Throw

            Catch ex As Exception
                tmr.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.GetDataTable: " &
                  "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            ' This is an empty table when nothing matches. With no parameters it holds every row.
            Return dtTarget
        End Using
    End Function

    '''<summary>
    '''Retrieves rows as a clsDtPosBarcodeFormats object from the PosBarcodeFormats table, using the requested sort order and requested parameters to match rows using equals.
    '''</summary>
    '''<param name="strOrderBy">The ORDER BY clause for the retrieve SQL statement (without the text "ORDER BY"). If an empty string is passed in, no sort order is applied.</param>
    '''<param name="scConnection">The SQLConnection instance used for database connection.</param>
    Friend Shared Function GetDataTableSort(strOrderBy As String, _
      ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) _
            As clsDtPosBarcodeFormats
        Using tmr As New TraceObject()
            Dim dtTarget As clsDtPosBarcodeFormats  'table to return

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim astrParamStmts As New List(Of String)

                ' Parameter names become the column names of the WHERE clause joined with AND, and
                ' the ORDER BY check follows that clause.
                strSQL = "SELECT [ID], " &
                  "[PrefixMatch], " &
                  "[DataFormat] " &
                  "FROM [PosBarcodeFormats]"

                'Add parameter statements (key matching)
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        astrParamStmts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrParamStmts.Count > 0 Then strSQL &= " WHERE " & Join(astrParamStmts.ToArray(), " AND ")

                ' ORDER BY must follow the WHERE clause built above, so this step has to stay
                ' after the filter.
                If strOrderBy <> "" Then
                    If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                        Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
                    End If
                    strSQL &= " ORDER BY " & strOrderBy
                End If

                Using scrCommand As New SqlCommand(strSQL, scConnection)
                    scrCommand.CommandTimeout = 60

                    'Add parameters
                    scrCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scrCommand)

                        dtTarget = New clsDtPosBarcodeFormats

                        'Do the query and fill the table
                        sdaAdapter.Fill(dtTarget)

                    End Using       'sdaAdapter
                End Using           'scrCommand

            Catch stx As System.Threading.ThreadAbortException
                tmr.Exception(stx)
                Throw

            Catch ex As Exception
                tmr.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.GetDataTable: " &
                  "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dtTarget
        End Using
    End Function

    '''<summary>
    '''Retrieves rows as a clsDtPosBarcodeFormats object from the PosBarcodeFormats table, using the requested parameters to match rows using LIKE on char/nchar/varchar/nvarchar/text/ntext columns and equals on other data types.
    '''</summary>
    '''<param name="scConnection">The SQLConnection instance used for database connection.</param>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) _
            As clsDtPosBarcodeFormats
        Using tmr As New TraceObject()
            Dim dtTarget As clsDtPosBarcodeFormats  'table to return

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim astrParamStmts As New List(Of String)

                strSQL = "SELECT [ID], " &
                  "[PrefixMatch], " &
                  "[DataFormat] " &
                  "FROM [PosBarcodeFormats]"

                'Add parameter statements (key matching)
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        'Use LIKE for char/nchar/varchar/nvarchar/text/ntext data types instead of equals
                        If TypeOf (spParam.Value) Is String Then
                            ' A String Value gives LIKE, so '%' and '_' are wildcards: "02%"
                            ' matches any PrefixMatch starting with "02". Other values, including
                            ' DBNull, compare with equals.
                            astrParamStmts.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            astrParamStmts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If astrParamStmts.Count > 0 Then strSQL &= " WHERE " & Join(astrParamStmts.ToArray(), " AND ")

                Using scrCommand As New SqlCommand(strSQL, scConnection)
                    scrCommand.CommandTimeout = 60

                    'Add parameters
                    scrCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scrCommand)

                        dtTarget = New clsDtPosBarcodeFormats

                        'Do the query and fill the table
                        sdaAdapter.Fill(dtTarget)

                    End Using       'sdaAdapter
                End Using           'scrCommand

            Catch stx As System.Threading.ThreadAbortException
                tmr.Exception(stx)
                Throw

            Catch ex As Exception
                tmr.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.GetDataTable: " &
                  "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dtTarget
        End Using
    End Function

    '''<summary>
    '''Retrieves rows as a clsDtPosBarcodeFormats object from the PosBarcodeFormats table, using the requested sort order and requested parameters to match rows using LIKE.
    '''</summary>
    '''<param name="strOrderBy">The ORDER BY clause for the retrieve SQL statement (without the text "ORDER BY"). If an empty string is passed in, no sort order is applied.</param>
    '''<param name="scConnection">The SQLConnection instance used for database connection.</param>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, _
      ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) _
            As clsDtPosBarcodeFormats
        Using tmr As New TraceObject()
            Dim dtTarget As clsDtPosBarcodeFormats  'table to return

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim astrParamStmts As New List(Of String)

                strSQL = "SELECT [ID], " &
                  "[PrefixMatch], " &
                  "[DataFormat] " &
                  "FROM [PosBarcodeFormats]"

                'Add parameter statements (key matching)
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        'Use LIKE for char/nchar/varchar/nvarchar/text/ntext data types instead of equals
                        If TypeOf (spParam.Value) Is String Then
                            ' As above, a String Value makes '%' and '_' wildcards, and any other
                            ' value compares with equals.
                            astrParamStmts.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            astrParamStmts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If astrParamStmts.Count > 0 Then strSQL &= " WHERE " & Join(astrParamStmts.ToArray(), " AND ")

                ' As above, this stays after the WHERE clause because ORDER BY must come last.
                If strOrderBy <> "" Then
                    If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                        Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
                    End If
                    strSQL &= " ORDER BY " & strOrderBy
                End If

                Using scrCommand As New SqlCommand(strSQL, scConnection)
                    scrCommand.CommandTimeout = 60

                    'Add parameters
                    scrCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scrCommand)

                        dtTarget = New clsDtPosBarcodeFormats

                        'Do the query and fill the table
                        sdaAdapter.Fill(dtTarget)

                    End Using       'sdaAdapter
                End Using           'scrCommand

            Catch stx As System.Threading.ThreadAbortException
                tmr.Exception(stx)
                Throw

            Catch ex As Exception
                tmr.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.GetDataTable: " &
                  "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dtTarget
        End Using
    End Function

    '''<summary>
    '''Retrieves the rows with the given ID as a clsDtPosBarcodeFormats object from the PosBarcodeFormats table.
    '''</summary>
    '''<param name="scConnection">The SQLConnection instance used for database connection.</param>
    '''<param name = "intID">The ID of the row to find.</param>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, _
      intID As Integer) As clsDtPosBarcodeFormats
        Using tmr As New TraceObject()
            Dim dtTarget As clsDtPosBarcodeFormats  'table to return

            Try
                Dim strSQL As String = "SELECT [ID], " &
                  "[PrefixMatch], " &
                  "[DataFormat] " &
                  "FROM [PosBarcodeFormats] " &
                  "WHERE [ID] = @ID"

                Using scrCommand As New SqlCommand(strSQL, scConnection)
                    scrCommand.CommandTimeout = 60
                    ' An ID with no row gives an empty table.
                    scrCommand.Parameters.AddWithValue("@ID", intID)

                    Using sdaAdapter As New SqlDataAdapter(scrCommand)

                        dtTarget = New clsDtPosBarcodeFormats

                        'Do the query and fill the table
                        sdaAdapter.Fill(dtTarget)

                    End Using       'sdaAdapter
                End Using           'scrCommand

            Catch stx As System.Threading.ThreadAbortException
                tmr.Exception(stx)
                Throw

            Catch ex As Exception
                tmr.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.GetDataTable: " &
                  "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dtTarget
        End Using
    End Function

    ''' <summary>
    ''' Retrieves the rows with the given ID, sorted by strOrderBy. An empty or Nothing sort clause
    ''' leaves them in server order.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ByVal scConnection As SqlConnection, _
                                         ByVal intID As Integer) As clsDtPosBarcodeFormats
        Using tmr As New TraceObject()
            Dim dtTarget As clsDtPosBarcodeFormats  'table to return

            Try
                Dim strSQL As String = "SELECT [ID], " &
                  "[PrefixMatch], " &
                  "[DataFormat] " &
                  "FROM [PosBarcodeFormats] " &
                  "WHERE [ID] = @ID"

                If strOrderBy <> "" Then
                    If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                        Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
                    End If
                    strSQL &= " ORDER BY " & strOrderBy
                End If

                Using scrCommand As New SqlCommand(strSQL, scConnection)
                    scrCommand.CommandTimeout = 60
                    scrCommand.Parameters.AddWithValue("@ID", intID)

                    Using sdaAdapter As New SqlDataAdapter(scrCommand)

                        dtTarget = New clsDtPosBarcodeFormats

                        'Do the query and fill the table
                        sdaAdapter.Fill(dtTarget)

                    End Using       'sdaAdapter
                End Using           'scrCommand

            Catch stx As System.Threading.ThreadAbortException
                tmr.Exception(stx)
                Throw

            Catch ex As Exception
                tmr.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.GetDataTable: " &
                  "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dtTarget
        End Using
    End Function

#End Region 'GetDataTable()

#Region "GetDataSet"

    '''<Summary>Retrieves a clsDsPosBarcodeFormats instance filled with data from PosBarcodeFormats table</Summary>
    '''<param name="scConnection">The SQLConnection instance used for database connection.</param>
    Friend Shared Function GetDataSet( _
      ByVal scConnection As SqlConnection) As clsDsPosBarcodeFormats

        Using tmr As New TraceObject()
            Dim dsTarget As clsDsPosBarcodeFormats  'table to return

            Try
                Dim strSQL As String = "SELECT [ID], " &
                  "[PrefixMatch], " &
                  "[DataFormat] " &
                  "FROM [PosBarcodeFormats]"

                Using scrCommand As New SqlCommand(strSQL, scConnection)
                    scrCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scrCommand)

                        ' Fill with a table name loads the rows into the data set table called
                        ' "PosBarcodeFormats" and adds a new table if none has that name. The name
                        ' must therefore match the typed table for its rows to be filled.
                        dsTarget = New clsDsPosBarcodeFormats

                        'Do the query and fill the table
                        sdaAdapter.Fill(dsTarget, "PosBarcodeFormats")

                    End Using       'sdaAdapter
                End Using           'scrCommand

            Catch stx As System.Threading.ThreadAbortException
                tmr.Exception(stx)
                Throw

            Catch ex As Exception
                tmr.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.GetDataSet: " &
                  "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dsTarget
        End Using
    End Function

    ''' <summary>
    ''' Retrieves every row into a clsDsPosBarcodeFormats, sorted by strOrderBy unless it is empty
    ''' or Nothing. The clause is checked the same way as in GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, ByVal scConnection As SqlConnection) _
            As clsDsPosBarcodeFormats
        Using tmr As New TraceObject()
            Dim dsTarget As clsDsPosBarcodeFormats  'table to return

            Try
                Dim strSQL As String = "SELECT [ID], " &
                  "[PrefixMatch], " &
                  "[DataFormat] " &
                  "FROM [PosBarcodeFormats]"

                If strOrderBy <> "" Then
                    If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                        Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
                    End If
                    strSQL &= " ORDER BY " & strOrderBy
                End If

                Using scrCommand As New SqlCommand(strSQL, scConnection)
                    scrCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scrCommand)

                        ' As in GetDataSet, the rows go into the data set table named
                        ' "PosBarcodeFormats".
                        dsTarget = New clsDsPosBarcodeFormats

                        'Do the query and fill the table
                        sdaAdapter.Fill(dsTarget, "PosBarcodeFormats")

                    End Using       'sdaAdapter
                End Using           'scrCommand

            Catch stx As System.Threading.ThreadAbortException
                tmr.Exception(stx)
                Throw

            Catch ex As Exception
                tmr.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.GetDataSet: " &
                  "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try

            Return dsTarget
        End Using
    End Function

#End Region 'GetDataSet()

#End Region  'Select¦Retrieve Methods

End Class
