' Reads rows of the OperatorAccess table through a SqlConnection the caller supplies and returns
' them as a typed row, a typed table or a typed data set. Each reader builds a SELECT of the same
' three columns and may add a WHERE clause, built either from fixed key values or from
' SqlParameter names, and may append an ORDER BY checked by SafeOrderBy. A SqlDataAdapter then
' fills the result. Every call runs inside a modPerformance.TraceObject scope: a
' ThreadAbortException is passed to the trace and rethrown unchanged, and any other failure is
' passed to it and rethrown as an ApplicationException that holds the original. The methods keep
' no state between calls and never open or close the connection themselves.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOperatorAccess

    ''' <summary>
    ''' Guards the text placed after ORDER BY, which cannot be sent as a SqlParameter. It lets
    ''' through only letters, digits, underscore, whitespace, square brackets, commas and dots. For
    ''' example, "[fldAccessID] DESC, fldOperatorCode" passes, while anything with a semicolon,
    ''' quote, dash or parenthesis throws. Nothing or an empty string gives (SELECT NULL), a sort in
    ''' no set order, without a check.
    ''' </summary>
    Private Shared Function SafeOrderBy(ByVal strOrderBy As String) As String
        If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
        ' The whole string is matched against g_strOrderByListPattern, so that pattern alone
        ' decides what is accepted, and changing it changes what every Sort method in this file
        ' will run.
        If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            ' The check rejects input rather than escaping it: a failing clause is never altered,
            ' and no command is built or sent.
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' The text comes back exactly as given, with no trimming or quoting, and each caller
        ' splices it straight after ORDER BY.
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Looks up one OperatorAccess row by operator code and access ID and returns it as a
    ''' clsDrOperatorAccess, or Nothing when no row matches. If several rows match, only the first
    ''' row the server returns is kept.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
                                      ByVal shtfldOperatorCode As Int16, _
                                      ByVal lngfldAccessID As Int64) As clsDrOperatorAccess

        ' The trace scope covers the whole call, so it is disposed only after the return value is
        ' fixed, and also when an exception leaves the method.
        Using tmrTrace As New modPerformance.TraceObject
            Dim drOperatorAccess As clsDrOperatorAccess = Nothing

            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"
                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    ' Sixty seconds, in place of the SqlCommand default of thirty; every command
                    ' in this file uses the same limit.
                    scmdCommand.CommandTimeout = 60
                    ' Both key values are sent as parameters, so the statement text never changes
                    ' with the key. AddWithValue infers SmallInt from the Int16 and BigInt from
                    ' the Int64.
                    scmdCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    scmdCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        Using dtOperatorAccess As New clsDtOperatorAccess
                            ' Fill opens the connection if it is closed and closes it again
                            ' afterwards; a connection that is already open is left open, so the
                            ' caller keeps ownership of its state.
                            sdaDataAdapter.Fill(dtOperatorAccess)
                            If dtOperatorAccess.Rows.Count > 0 Then
                                ' The cast relies on clsDtOperatorAccess producing rows of type
                                ' clsDrOperatorAccess; otherwise the InvalidCastException would be
                                ' wrapped by the general catch below.
                                drOperatorAccess = CType(dtOperatorAccess.Rows(0), clsDrOperatorAccess)
                            End If
                        End Using
                    End Using
                End Using

            Catch est As System.Threading.ThreadAbortException

                ' This clause must come before the general one, or the abort would be wrapped as
                ' an ApplicationException. The bare Throw keeps the original exception and its
                ' stack intact.
                tmrTrace.Exception(est)
                Throw

            Catch ex As Exception

                tmrTrace.Exception(ex)

                ' The message carries the method name, and the original stays as InnerException,
                ' so a caller that catches ApplicationException can still reach the SqlException
                ' or other cause.
                Throw New ApplicationException("clsDbOperatorAccess.GetDataRow: " & _
                                               "Error retrieving data from table ""OperatorAccess"": " & _
                                               ex.Message, ex)

            End Try

            ' This line runs only on success, since both catches rethrow; Nothing here means no
            ' row matched the key.
            Return drOperatorAccess
        End Using
    End Function

    ''' <summary>
    ''' Returns every OperatorAccess row, unfiltered and in no guaranteed order, as a new
    ''' clsDtOperatorAccess.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As clsDtOperatorAccess

        Using tmrTrace As New modPerformance.TraceObject
            ' Assigned only inside the Try. Because every catch rethrows, the Return below runs
            ' only after Fill has completed, so this method never returns Nothing.
            Dim dtOperatorAccess As clsDtOperatorAccess

            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)

                        dtOperatorAccess = New clsDtOperatorAccess
                        sdaDataAdapter.Fill(dtOperatorAccess)
                    End Using
                End Using

            Catch est As System.Threading.ThreadAbortException

                tmrTrace.Exception(est)
                Throw

            Catch ex As Exception

                tmrTrace.Exception(ex)

                Throw New ApplicationException("clsDbOperatorAccess.GetDataTable: " & _
                                               "Error retrieving data from table ""OperatorAccess"": " & _
                                               ex.Message, ex)

            End Try

            ' An empty table still comes back as a clsDtOperatorAccess with zero rows, not as
            ' Nothing.
            Return dtOperatorAccess
        End Using
    End Function

    ''' <summary>
    ''' The same query as GetDataTable with an ORDER BY taken from strOrderBy, for example
    ''' "fldOperatorCode, fldAccessID DESC". An empty or missing sort string still gives valid SQL.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDtOperatorAccess

        Using tmrTrace As New modPerformance.TraceObject
            Dim dtOperatorAccess As clsDtOperatorAccess

            Try
                ' SafeOrderBy runs while the statement is built, inside the Try. A rejected clause
                ' therefore throws before any command exists and reaches the caller wrapped by the
                ' general catch, with its own message kept as the inner exception.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] ORDER BY " & SafeOrderBy(strOrderBy)
                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)

                        dtOperatorAccess = New clsDtOperatorAccess
                        sdaDataAdapter.Fill(dtOperatorAccess)
                    End Using
                End Using

            Catch est As System.Threading.ThreadAbortException

                tmrTrace.Exception(est)
                Throw

            Catch ex As Exception

                tmrTrace.Exception(ex)

                Throw New ApplicationException("clsDbOperatorAccess.GetDataTable: " & _
                                               "Error retrieving data from table ""OperatorAccess"": " & _
                                               ex.Message, ex)

            End Try

            Return dtOperatorAccess
        End Using
    End Function

    ''' <summary>
    ''' Filters by equality on whatever columns the caller names through the parameters. Each
    ''' SqlParameter name, minus its @, becomes the bracketed column it is compared with, and the
    ''' conditions are joined with AND. With no parameters there is no WHERE and every row is
    ''' returned.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) _
                                        As clsDtOperatorAccess

        Using tmrTrace As New modPerformance.TraceObject
            Dim dtOperatorAccess As clsDtOperatorAccess

            Try
                Dim lstrSQL As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' A name without @ is rejected before any SQL is sent, because the same name
                    ' has to serve both as the placeholder and, once stripped, as the column.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' A parameter named "@fldAccessID" adds "[fldAccessID] = @fldAccessID";
                        ' Trim removes the @ so only the column part sits between the brackets.
                        lstrSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' Two parameters, @fldOperatorCode and @fldAccessID, give "WHERE [fldOperatorCode]
                ' = @fldOperatorCode AND [fldAccessID] = @fldAccessID"; an empty list leaves the
                ' statement unfiltered.
                If lstrSQL.Count > 0 Then strSQL &= " WHERE " & Join(lstrSQL.ToArray, " AND ")

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached, so the names, values and
                    ' types the statement refers to are exactly those supplied. A SqlParameter can
                    ' belong to only one parameter collection at a time, so one already held by
                    ' another command makes this call throw.
                    scmdCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)

                        dtOperatorAccess = New clsDtOperatorAccess
                        sdaDataAdapter.Fill(dtOperatorAccess)
                    End Using
                End Using

            Catch est As System.Threading.ThreadAbortException

                tmrTrace.Exception(est)
                Throw

            Catch ex As Exception

                tmrTrace.Exception(ex)

                ' Errors from Fill end up here, wrapped with the original kept as the inner
                ' exception. One example is a SqlException for a column that a parameter name
                ' refers to but the table lacks.
                Throw New ApplicationException("clsDbOperatorAccess.GetDataTable: " & _
                                               "Error retrieving data from table ""OperatorAccess"": " & _
                                               ex.Message, ex)

            End Try

            Return dtOperatorAccess
        End Using
    End Function

    ''' <summary>
    ''' Combines the named-parameter equality filter of the GetDataTable overload with the checked
    ''' ORDER BY of GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) _
                                            As clsDtOperatorAccess

        Using tmrTrace As New modPerformance.TraceObject
            Dim dtOperatorAccess As clsDtOperatorAccess

            Try
                Dim lstrSQL As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstrSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstrSQL.Count > 0 Then strSQL &= " WHERE " & Join(lstrSQL.ToArray, " AND ")

                ' ORDER BY has to follow the WHERE clause, so it is added only after the filter
                ' has been joined; with no parameters it follows FROM [OperatorAccess] directly.
                strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 60
                    scmdCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)

                        dtOperatorAccess = New clsDtOperatorAccess
                        sdaDataAdapter.Fill(dtOperatorAccess)
                    End Using
                End Using

            Catch est As System.Threading.ThreadAbortException

                tmrTrace.Exception(est)
                Throw

            Catch ex As Exception

                tmrTrace.Exception(ex)

                Throw New ApplicationException("clsDbOperatorAccess.GetDataTable: " & _
                                               "Error retrieving data from table ""OperatorAccess"": " & _
                                               ex.Message, ex)

            End Try

            Return dtOperatorAccess
        End Using
    End Function

    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) _
                                            As clsDtOperatorAccess

        Using tmrTrace As New modPerformance.TraceObject
            Dim dtOperatorAccess As clsDtOperatorAccess

            Try
                Dim lstrSQL As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' The choice depends only on the runtime type of Value, not on the
                        ' parameter's SqlDbType, so a DBNull or numeric value takes the = branch.
                        ' The pattern is used as given, so any % or _ in it acts as a wildcard.
                        If TypeOf spParam.Value Is String Then
                            lstrSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstrSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next

                If lstrSQL.Count > 0 Then strSQL &= " WHERE " & Join(lstrSQL.ToArray, " AND ")

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 60
                    scmdCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)

                        dtOperatorAccess = New clsDtOperatorAccess
                        sdaDataAdapter.Fill(dtOperatorAccess)
                    End Using
                End Using

            Catch est As System.Threading.ThreadAbortException

                tmrTrace.Exception(est)
                Throw

            Catch ex As Exception

                tmrTrace.Exception(ex)

                Throw New ApplicationException("clsDbOperatorAccess.GetDataTable: " & _
                                               "Error retrieving data from table ""OperatorAccess"": " & _
                                               ex.Message, ex)

            End Try

            Return dtOperatorAccess
        End Using
    End Function

    ''' <summary>
    ''' The LIKE-or-equality filter of GetDataTableLike, followed by the checked ORDER BY, which is
    ''' added after the WHERE as in GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) _
                                                As clsDtOperatorAccess

        Using tmrTrace As New modPerformance.TraceObject
            Dim dtOperatorAccess As clsDtOperatorAccess

            Try
                Dim lstrSQL As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        If TypeOf spParam.Value Is String Then
                            lstrSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstrSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next

                If lstrSQL.Count > 0 Then strSQL &= " WHERE " & Join(lstrSQL.ToArray, " AND ")

                ' The sort is added last, so it applies only to rows that already passed the LIKE
                ' and equality conditions.
                strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 60
                    scmdCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)

                        dtOperatorAccess = New clsDtOperatorAccess
                        sdaDataAdapter.Fill(dtOperatorAccess)
                    End Using
                End Using

            Catch est As System.Threading.ThreadAbortException

                tmrTrace.Exception(est)
                Throw

            Catch ex As Exception

                tmrTrace.Exception(ex)

                Throw New ApplicationException("clsDbOperatorAccess.GetDataTable: " & _
                                               "Error retrieving data from table ""OperatorAccess"": " & _
                                               ex.Message, ex)

            End Try

            Return dtOperatorAccess
        End Using
    End Function

    ''' <summary>
    ''' The same key lookup as GetDataRow, but it returns the whole filled table. The caller sees
    ''' every matching row, or an empty table when none match, instead of a single row or Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
                                        ByVal shtfldOperatorCode As Int16, _
                                        ByVal lngfldAccessID As Int64) As clsDtOperatorAccess

        Using tmrTrace As New modPerformance.TraceObject
            Dim dtOperatorAccess As clsDtOperatorAccess

            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"
                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 60
                    scmdCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    scmdCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        dtOperatorAccess = New clsDtOperatorAccess
                        sdaDataAdapter.Fill(dtOperatorAccess)
                    End Using
                End Using

            Catch est As System.Threading.ThreadAbortException

                tmrTrace.Exception(est)
                Throw

            Catch ex As Exception

                tmrTrace.Exception(ex)

                Throw New ApplicationException("clsDbOperatorAccess.GetDataTable: " & _
                                               "Error retrieving data from table ""OperatorAccess"": " & _
                                               ex.Message, ex)

            End Try

            Return dtOperatorAccess
        End Using
    End Function

    ''' <summary>
    ''' The key lookup of the overload above with an ORDER BY from SafeOrderBy; the sort only orders
    ''' rows that already match both key values.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, _
                                        ByVal shtfldOperatorCode As Int16, _
                                        ByVal lngfldAccessID As Int64) As clsDtOperatorAccess

        Using tmrTrace As New modPerformance.TraceObject
            Dim dtOperatorAccess As clsDtOperatorAccess

            Try
                ' Only the two key values are parameters; the sort list cannot be one, so it is
                ' joined to the text after the parameterised WHERE.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID ORDER BY " & SafeOrderBy(strOrderBy)
                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 60
                    scmdCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    scmdCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        dtOperatorAccess = New clsDtOperatorAccess
                        sdaDataAdapter.Fill(dtOperatorAccess)
                    End Using
                End Using

            Catch est As System.Threading.ThreadAbortException

                tmrTrace.Exception(est)
                Throw

            Catch ex As Exception

                tmrTrace.Exception(ex)

                Throw New ApplicationException("clsDbOperatorAccess.GetDataTable: " & _
                                               "Error retrieving data from table ""OperatorAccess"": " & _
                                               ex.Message, ex)

            End Try

            Return dtOperatorAccess
        End Using
    End Function

    ''' <summary>
    ''' Returns every OperatorAccess row inside a new clsDsOperatorAccess rather than as a bare
    ''' table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDsOperatorAccess

        Using tmrTrace As New modPerformance.TraceObject
            Dim dsOperatorAccess As clsDsOperatorAccess

            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        dsOperatorAccess = New clsDsOperatorAccess
                        ' Fill with a table name loads the rows into the data set's table called
                        ' OperatorAccess and creates one by that name if none exists, so callers
                        ' must read the result through that name.
                        sdaDataAdapter.Fill(dsOperatorAccess, "OperatorAccess")
                    End Using
                End Using

            Catch est As System.Threading.ThreadAbortException

                tmrTrace.Exception(est)
                Throw

            Catch ex As Exception

                tmrTrace.Exception(ex)

                Throw New ApplicationException("clsDbOperatorAccess.GetDataSet: " & _
                                               "Error retrieving data from table ""OperatorAccess"": " & _
                                               ex.Message, ex)

            End Try

            Return dsOperatorAccess
        End Using
    End Function

    ''' <summary>
    ''' The data set form of GetDataTableSort: all rows, ordered by the checked strOrderBy, loaded
    ''' into the OperatorAccess table of a new clsDsOperatorAccess.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDsOperatorAccess

        Using tmrTrace As New modPerformance.TraceObject
            Dim dsOperatorAccess As clsDsOperatorAccess

            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] ORDER BY " & SafeOrderBy(strOrderBy)
                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        dsOperatorAccess = New clsDsOperatorAccess
                        sdaDataAdapter.Fill(dsOperatorAccess, "OperatorAccess")
                    End Using
                End Using

            Catch est As System.Threading.ThreadAbortException

                tmrTrace.Exception(est)
                Throw

            Catch ex As Exception

                tmrTrace.Exception(ex)

                Throw New ApplicationException("clsDbOperatorAccess.GetDataSet: " & _
                                               "Error retrieving data from table ""OperatorAccess"": " & _
                                               ex.Message, ex)

            End Try

            Return dsOperatorAccess
        End Using
    End Function

    ''' <summary>
    ''' The data set form of the named-parameter equality filter. It builds the WHERE the same way
    ''' and applies the same @ check, then loads the rows into the data set's OperatorAccess table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) _
                                      As clsDsOperatorAccess

        Using tmrTrace As New modPerformance.TraceObject
            Dim dsOperatorAccess As clsDsOperatorAccess

            Try
                Dim lstrSQL As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstrSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstrSQL.Count > 0 Then strSQL &= " WHERE " & Join(lstrSQL.ToArray, " AND ")

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 60
                    scmdCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)

                        dsOperatorAccess = New clsDsOperatorAccess
                        sdaDataAdapter.Fill(dsOperatorAccess, "OperatorAccess")
                    End Using
                End Using

            Catch est As System.Threading.ThreadAbortException

                tmrTrace.Exception(est)
                Throw

            Catch ex As Exception

                tmrTrace.Exception(ex)

                Throw New ApplicationException("clsDbOperatorAccess.GetDataSet: " & _
                                               "Error retrieving data from table ""OperatorAccess"": " & _
                                               ex.Message, ex)

            End Try

            Return dsOperatorAccess
        End Using
    End Function
    ''' <summary>
    ''' The named-parameter equality filter plus the checked ORDER BY, returning a data set; the
    ''' WHERE comes before the ORDER BY, as in GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) _
                                        As clsDsOperatorAccess

        Using tmrTrace As New modPerformance.TraceObject
            Dim dsOperatorAccess As clsDsOperatorAccess

            Try
                Dim lstrSQL As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstrSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstrSQL.Count > 0 Then strSQL &= " WHERE " & Join(lstrSQL.ToArray, " AND ")

                strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 60
                    scmdCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)

                        dsOperatorAccess = New clsDsOperatorAccess
                        sdaDataAdapter.Fill(dsOperatorAccess, "OperatorAccess")
                    End Using
                End Using

            Catch est As System.Threading.ThreadAbortException

                tmrTrace.Exception(est)
                Throw

            Catch ex As Exception

                tmrTrace.Exception(ex)

                Throw New ApplicationException("clsDbOperatorAccess.GetDataSet: " & _
                                               "Error retrieving data from table ""OperatorAccess"": " & _
                                               ex.Message, ex)

            End Try

            Return dsOperatorAccess
        End Using
    End Function

    ''' <summary>
    ''' The data set form of GetDataTableLike: String-valued parameters use LIKE, all others use =,
    ''' and all are joined with AND. No ORDER BY is added, so rows come back in no guaranteed order.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) _
                                            As clsDsOperatorAccess

        Using tmrTrace As New modPerformance.TraceObject
            Dim dsOperatorAccess As clsDsOperatorAccess

            Try
                Dim lstrSQL As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' As in GetDataTableLike, only the runtime type of Value decides between
                        ' LIKE and =, and the caller's wildcards are passed through unchanged.
                        If TypeOf spParam.Value Is String Then
                            lstrSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstrSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next

                If lstrSQL.Count > 0 Then strSQL &= " WHERE " & Join(lstrSQL.ToArray, " AND ")

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 60
                    scmdCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)

                        dsOperatorAccess = New clsDsOperatorAccess
                        sdaDataAdapter.Fill(dsOperatorAccess, "OperatorAccess")
                    End Using
                End Using

            Catch est As System.Threading.ThreadAbortException

                tmrTrace.Exception(est)
                Throw

            Catch ex As Exception

                tmrTrace.Exception(ex)

                Throw New ApplicationException("clsDbOperatorAccess.GetDataSet: " & _
                                               "Error retrieving data from table ""OperatorAccess"": " & _
                                               ex.Message, ex)

            End Try

            ' As with every method in this file, each call returns a new object that belongs to
            ' the caller.
            Return dsOperatorAccess
        End Using
    End Function

End Class
