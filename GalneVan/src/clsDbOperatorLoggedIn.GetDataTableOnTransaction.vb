' Reads the OperatorLoggedIn table's three columns (OperatorCode, Register, LastSeenUTC) over a
' connection and transaction that the caller supplies, and returns the rows as either a typed
' table or a typed dataset. The variants differ in three ways: an optional equality filter built
' from the names of the SqlParameter arguments, a LIKE filter used for string-valued parameters,
' and an ORDER BY clause that ValidateOrderBy5 checks before it is appended. Every Get method
' builds its SQL text, binds the parameters, fills through a SqlDataAdapter with a 60-second
' timeout, and passes any failure to a trace object. Except for thread aborts, that failure is
' then rethrown wrapped in an ApplicationException. No state is kept between calls, and the caller
' owns and closes the connection and the transaction.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbOperatorLoggedIn

    ''' <summary>
    ''' Checks the clause's form only and does not confirm that the named columns exist. An unknown column
    ''' passes here, fails at the server, and reaches the caller as the wrapped
    ''' ApplicationException.
    ''' </summary>
    Private Shared Sub ValidateOrderBy5(ByVal strOrderBy As String)
        ' Only a comma-separated list of column names, bare or bracketed and optionally joined by
        ' periods, each with an optional ASC or DESC, passes.
        ' So "[Register] DESC, [OperatorCode]" is accepted, while anything with a quote,
        ' semicolon, hyphen or parenthesis throws. Nothing and the empty string also throw,
        ' because the pattern needs at least one character.
        If (strOrderBy Is Nothing) OrElse (Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?:ASC|DESC))?(?:\s*,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?:ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase)) Then
            ' This throw is not inside a Try here, but every caller makes the call inside its own
            ' Try. The general Catch there wraps it again, so the caller gets an
            ' ApplicationException whose message ends in "Invalid ORDER BY clause." and whose
            ' inner exception is this one.
            Throw New ApplicationException("Invalid ORDER BY clause.")
        End If
    End Sub

    ''' <summary>
    ''' Has no filter and no ORDER BY, so it returns every row of the table in whatever order the
    ''' server produces.
    ''' </summary>
    Friend Shared Function GetDataTable _
                                    (
                                        ByVal scConnection As SqlConnection,
                                        ByVal stTransaction As SqlTransaction
                                    ) As clsDtOperatorLoggedIn

        ' The Using disposes the trace object on every exit path, including the Return inside the
        ' nested Usings and both rethrows below.
        Using mptTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                ' The same three-column select text appears in every Get method in this file, so
                ' adding or renaming a column means editing each copy.
                strSQL = "SELECT " &
                            "[OperatorCode], " &
                            "[Register], " &
                            "[LastSeenUTC] " &
                            "FROM " &
                                "[OperatorLoggedIn]"
                ' The transaction has to belong to scConnection. If it does not, or if it is
                ' Nothing while the connection has a pending local transaction, SqlClient refuses
                ' to run the command and the failure comes back wrapped below.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' The timeout is in seconds. A query that runs longer than 60 seconds raises a
                    ' SqlException, which the general Catch wraps like any other error.
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtOperatorLoggedIn
                        ' Fill opens a closed connection and closes it again afterwards; a
                        ' connection holding a transaction is already open and stays open. The
                        ' rows stay in the returned table after the adapter and command are
                        ' disposed.
                        sdaAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                ' The original message is appended and the original exception is kept as
                ' InnerException. For example, a SqlException saying "Invalid column name 'X'."
                ' reaches the caller as "clsDbOperatorLoggedIn.GetDataTable: Error retrieving data
                ' from table "OperatorLoggedIn": Invalid column name 'X'."
                Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows, sorted by a caller-supplied ORDER BY list that is pasted into the SQL text
    ''' as it stands once it passes ValidateOrderBy5.
    ''' </summary>
    Friend Shared Function GetDataTableSort _
                                    (
                                        ByVal strOrderBy As String,
                                        ByVal scConnection As SqlConnection,
                                        ByVal stTransaction As SqlTransaction
                                    ) As clsDtOperatorLoggedIn

        Using mptTrace As New modPerformance.TraceObject
            Try
                ' The check runs before any SQL is built, so a rejected clause never reaches the
                ' server. Because it sits inside the Try, the rejection comes back through the
                ' general Catch below.
                ValidateOrderBy5(strOrderBy)
                Dim strSQL As String
                ' With strOrderBy = "[Register] DESC, [OperatorCode]" this produces "SELECT
                ' [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn] ORDER BY
                ' [Register] DESC, [OperatorCode]". The trailing space after the table name keeps
                ' ORDER BY separate from it.
                strSQL = "SELECT " &
                            "[OperatorCode], " &
                            "[Register], " &
                            "[LastSeenUTC] " &
                            "FROM " &
                                "[OperatorLoggedIn] " &
                            "ORDER BY " &
                                strOrderBy
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtOperatorLoggedIn
                        sdaAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                ' The sorted, filtered and LIKE table variants all use the GetDataTable prefix, so
                ' only the inner exception and the trace tell them apart.
                Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataTable _
                                    (
                                        ByVal scConnection As SqlConnection,
                                        ByVal stTransaction As SqlTransaction,
                                        ByVal ParamArray aspParams() As SqlParameter
                                    ) As clsDtOperatorLoggedIn

        Using mptTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aslConditions As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT " &
                            "[OperatorCode], " &
                            "[Register], " &
                            "[LastSeenUTC] " &
                            "FROM " &
                                "[OperatorLoggedIn]"

                ' Each element is read through ParameterName, so a Nothing element raises a
                ' NullReferenceException here, and the general Catch wraps it.
                For Each spParam In aspParams
                    ' A name without the leading "@" is rejected before any SQL is sent. This
                    ' message then becomes the tail of the wrapped ApplicationException.
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes every leading and trailing "@", so "@OperatorCode" gives
                    ' "[OperatorCode] = @OperatorCode". The bracketed part is the column and the
                    ' bare part is the placeholder, which the bound parameter of the same name
                    ' fills.
                    aslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                ' With no parameters the list stays empty and no WHERE is added, so an empty call
                ' filters nothing.
                If (aslConditions.Count > 0) Then
                    ' Conditions are joined with AND, so all of them must hold. Passing
                    ' @OperatorCode and @Register gives " WHERE [OperatorCode] = @OperatorCode AND
                    ' [Register] = @Register".
                    strSQL = strSQL & " WHERE " & Join(aslConditions.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' AddRange adds the caller's own SqlParameter objects to this command.
                    ' SqlClient refuses a parameter that already belongs to another command's
                    ' collection, so each call needs fresh parameter objects.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtOperatorLoggedIn
                        sdaAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter of the overload above with a validated ORDER BY list.
    ''' </summary>
    Friend Shared Function GetDataTableSort _
                                    (
                                        ByVal strOrderBy As String,
                                        ByVal scConnection As SqlConnection,
                                        ByVal stTransaction As SqlTransaction,
                                        ByVal ParamArray aspParams() As SqlParameter
                                    ) As clsDtOperatorLoggedIn

        Using mptTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aslConditions As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT " &
                            "[OperatorCode], " &
                            "[Register], " &
                            "[LastSeenUTC] " &
                            "FROM " &
                                "[OperatorLoggedIn]"

                For Each spParam In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                If (aslConditions.Count > 0) Then
                    strSQL = strSQL & " WHERE " & Join(aslConditions.ToArray, " AND ")
                End If

                ' Here validation comes after the WHERE text is built, so a bad parameter name is
                ' reported ahead of a bad ORDER BY. Both are still rejected before the server is
                ' contacted.
                ValidateOrderBy5(strOrderBy)
                ' The ORDER BY follows the WHERE. For example, @Register with "[LastSeenUTC] DESC"
                ' gives "... FROM [OperatorLoggedIn] WHERE [Register] = @Register ORDER BY
                ' [LastSeenUTC] DESC".
                strSQL = strSQL & " ORDER BY " &
                        strOrderBy
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtOperatorLoggedIn
                        sdaAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same as the filtered GetDataTable, except that a string-valued parameter becomes a LIKE
    ''' condition instead of an equality.
    ''' </summary>
    Friend Shared Function GetDataTableLike _
                                    (
                                        ByVal scConnection As SqlConnection,
                                        ByVal stTransaction As SqlTransaction,
                                        ByVal ParamArray aspParams() As SqlParameter
                                    ) As clsDtOperatorLoggedIn

        Using mptTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aslConditions As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT " &
                            "[OperatorCode], " &
                            "[Register], " &
                            "[LastSeenUTC] " &
                            "FROM " &
                                "[OperatorLoggedIn]"

                For Each spParam In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on the column. A String
                    ' gives LIKE, while Nothing, DBNull and numbers or dates give "=". No
                    ' wildcards are added, so the caller puts them into the value: "R1%" matches
                    ' registers that start with R1, and "R1" on its own behaves like an equality
                    ' match.
                    If (TypeOf spParam.Value Is String) Then
                        aslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If (aslConditions.Count > 0) Then
                    strSQL = strSQL & " WHERE " & Join(aslConditions.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtOperatorLoggedIn
                        sdaAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Table variant that combines the LIKE-or-equality filter with a validated ORDER BY list.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort _
                                    (
                                        ByVal strOrderBy As String,
                                        ByVal scConnection As SqlConnection,
                                        ByVal stTransaction As SqlTransaction,
                                        ByVal ParamArray aspParams() As SqlParameter
                                    ) As clsDtOperatorLoggedIn

        Using mptTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aslConditions As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT " &
                            "[OperatorCode], " &
                            "[Register], " &
                            "[LastSeenUTC] " &
                            "FROM " &
                                "[OperatorLoggedIn]"

                For Each spParam In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If (TypeOf spParam.Value Is String) Then
                        aslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If (aslConditions.Count > 0) Then
                    strSQL = strSQL & " WHERE " & Join(aslConditions.ToArray, " AND ")
                End If

                ' As in GetDataTableSort with parameters, the clause is checked only after all
                ' parameter names have passed.
                ValidateOrderBy5(strOrderBy)
                strSQL = strSQL & " ORDER BY " &
                        strOrderBy
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtOperatorLoggedIn
                        sdaAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every row unfiltered, like the first GetDataTable, but inside a typed dataset
    ''' instead of a bare typed table.
    ''' </summary>
    Friend Shared Function GetDataSet _
                                    (
                                        ByVal scConnection As SqlConnection,
                                        ByVal stTransaction As SqlTransaction
                                    ) As clsDsOperatorLoggedIn

        Using mptTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT " &
                            "[OperatorCode], " &
                            "[Register], " &
                            "[LastSeenUTC] " &
                            "FROM " &
                                "[OperatorLoggedIn]"
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDs As New clsDsOperatorLoggedIn
                        ' Fill with a table name puts the rows into the dataset table called
                        ' "OperatorLoggedIn" and creates that table if the dataset has none. If
                        ' this string and the dataset's table name stop matching, the rows end up
                        ' in a separate table.
                        sdaAdapter.Fill(dsDs, "OperatorLoggedIn")
                        Return dsDs
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                ' The dataset variants share the GetDataSet prefix, just as the table variants
                ' share GetDataTable.
                Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Dataset counterpart of the first GetDataTableSort. It validates the clause before it builds
    ''' the SQL text.
    ''' </summary>
    Friend Shared Function GetDataSetSort _
                                    (
                                        ByVal strOrderBy As String,
                                        ByVal scConnection As SqlConnection,
                                        ByVal stTransaction As SqlTransaction
                                    ) As clsDsOperatorLoggedIn

        Using mptTrace As New modPerformance.TraceObject
            Try
                ' Validation runs inside the Try, so a rejected clause reaches the caller wrapped
                ' under the GetDataSet prefix.
                ValidateOrderBy5(strOrderBy)
                Dim strSQL As String
                strSQL = "SELECT " &
                            "[OperatorCode], " &
                            "[Register], " &
                            "[LastSeenUTC] " &
                            "FROM " &
                                "[OperatorLoggedIn] " &
                            "ORDER BY " &
                                strOrderBy
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDs As New clsDsOperatorLoggedIn
                        sdaAdapter.Fill(dsDs, "OperatorLoggedIn")
                        Return dsDs
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Dataset counterpart of the equality-filtered GetDataTable. It follows the same rules for
    ''' parameter names and for an empty parameter list.
    ''' </summary>
    Friend Shared Function GetDataSet _
                                    (
                                        ByVal scConnection As SqlConnection,
                                        ByVal stTransaction As SqlTransaction,
                                        ByVal ParamArray aspParams() As SqlParameter
                                    ) As clsDsOperatorLoggedIn

        Using mptTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aslConditions As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT " &
                            "[OperatorCode], " &
                            "[Register], " &
                            "[LastSeenUTC] " &
                            "FROM " &
                                "[OperatorLoggedIn]"

                For Each spParam In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Produces "[Name] = @Name" for every parameter, whatever its value type; only
                    ' the Like variants switch to LIKE.
                    aslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                If (aslConditions.Count > 0) Then
                    strSQL = strSQL & " WHERE " & Join(aslConditions.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' These parameter objects become owned by this command, so a second call needs
                    ' new SqlParameter instances.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDs As New clsDsOperatorLoggedIn
                        sdaAdapter.Fill(dsDs, "OperatorLoggedIn")
                        Return dsDs
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Dataset counterpart of the filtered, sorted GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataSetSort _
                                    (
                                        ByVal strOrderBy As String,
                                        ByVal scConnection As SqlConnection,
                                        ByVal stTransaction As SqlTransaction,
                                        ByVal ParamArray aspParams() As SqlParameter
                                    ) As clsDsOperatorLoggedIn

        Using mptTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aslConditions As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT " &
                            "[OperatorCode], " &
                            "[Register], " &
                            "[LastSeenUTC] " &
                            "FROM " &
                                "[OperatorLoggedIn]"

                For Each spParam In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                If (aslConditions.Count > 0) Then
                    strSQL = strSQL & " WHERE " & Join(aslConditions.ToArray, " AND ")
                End If

                ' The clause is checked after the WHERE text is built, so a missing "@" is
                ' reported first.
                ValidateOrderBy5(strOrderBy)
                strSQL = strSQL & " ORDER BY " &
                        strOrderBy
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDs As New clsDsOperatorLoggedIn
                        sdaAdapter.Fill(dsDs, "OperatorLoggedIn")
                        Return dsDs
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Dataset counterpart of GetDataTableLike. String values are compared with LIKE and all other
    ''' values with "=".
    ''' </summary>
    Friend Shared Function GetDataSetLike _
                                    (
                                        ByVal scConnection As SqlConnection,
                                        ByVal stTransaction As SqlTransaction,
                                        ByVal ParamArray aspParams() As SqlParameter
                                    ) As clsDsOperatorLoggedIn

        Using mptTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aslConditions As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT " &
                            "[OperatorCode], " &
                            "[Register], " &
                            "[LastSeenUTC] " &
                            "FROM " &
                                "[OperatorLoggedIn]"

                For Each spParam In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' A parameter whose Value is Nothing is not a String here, so it gets an "="
                    ' condition.
                    If (TypeOf spParam.Value Is String) Then
                        aslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If (aslConditions.Count > 0) Then
                    strSQL = strSQL & " WHERE " & Join(aslConditions.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDs As New clsDsOperatorLoggedIn
                        sdaAdapter.Fill(dsDs, "OperatorLoggedIn")
                        Return dsDs
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Dataset counterpart of GetDataTableLikeSort.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort _
                                    (
                                        ByVal strOrderBy As String,
                                        ByVal scConnection As SqlConnection,
                                        ByVal stTransaction As SqlTransaction,
                                        ByVal ParamArray aspParams() As SqlParameter
                                    ) As clsDsOperatorLoggedIn

        Using mptTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aslConditions As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT " &
                            "[OperatorCode], " &
                            "[Register], " &
                            "[LastSeenUTC] " &
                            "FROM " &
                                "[OperatorLoggedIn]"

                For Each spParam In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If (TypeOf spParam.Value Is String) Then
                        aslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If (aslConditions.Count > 0) Then
                    strSQL = strSQL & " WHERE " & Join(aslConditions.ToArray, " AND ")
                End If

                ' The validated list is appended after any WHERE text, just as in the other
                ' filtered, sorted variants.
                ValidateOrderBy5(strOrderBy)
                strSQL = strSQL & " ORDER BY " &
                        strOrderBy
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDs As New clsDsOperatorLoggedIn
                        sdaAdapter.Fill(dsDs, "OperatorLoggedIn")
                        Return dsDs
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Despite the name, it has no filter and no parameters, so the dataset receives every row of
    ''' the table, the same result as the two-argument GetDataSet.
    ''' </summary>
    Friend Shared Function GetRecord _
                                    (
                                        ByVal scConnection As SqlConnection,
                                        ByVal stTransaction As SqlTransaction
                                    ) As clsDsOperatorLoggedIn

        Using mptTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT " &
                            "[OperatorCode], " &
                            "[Register], " &
                            "[LastSeenUTC] " &
                            "FROM " &
                                "[OperatorLoggedIn]"
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDs As New clsDsOperatorLoggedIn
                        ' Rows go into the dataset table named "OperatorLoggedIn", the same name
                        ' the GetDataSet variants use.
                        sdaAdapter.Fill(dsDs, "OperatorLoggedIn")
                        Return dsDs
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                ' This is the only method that reports failures under the GetRecord prefix. The
                ' original exception is still kept as the inner exception.
                Throw New ApplicationException("clsDbOperatorLoggedIn.GetRecord: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
