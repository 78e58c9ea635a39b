' Reads the PosTillCountDenominations table (DenominationID, Name, Value and SortIndex) into a
' typed DataTable or typed DataSet, using a connection and transaction that the caller supplies.
' Each reader builds its SELECT text and may add a WHERE clause, built either from SqlParameter
' names or from a single DenominationID. It may then append an ORDER BY that must first pass
' CheckedOrderBy, and fills the result through a SqlDataAdapter with a 60-second command timeout.
' Every reader runs inside a TraceObject scope and logs any exception to it. It rethrows the
' exception wrapped in an ApplicationException, except a thread abort, which is rethrown
' unchanged. The Like variants differ from the plain ones only in using LIKE for string-valued
' parameters.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosTillCountDenominations

#Region "GetData"

    ''' <summary>
    ''' Accepts one or more sort terms separated by commas. Each term is an identifier, optionally
    ''' qualified by dotted prefixes, and may be followed by ASC or DESC in any case. An identifier
    ''' is either a run of word characters or a bracketed name that holds no closing bracket or line
    ''' break. The anchors force the whole string to match, so "[SortIndex] DESC, Name" passes,
    ''' while "Name; SELECT 1" or "Value + 1" fails at the semicolon or plus sign.
    ''' </summary>
    Private Shared ReadOnly rxOrderByCheck As New Regex("^\s*(?:(?:\[[^\]\r\n]+\]|\w+)\.)*(?:\[[^\]\r\n]+\]|\w+)(?:\s+(?:ASC|DESC))?(?:\s*,\s*(?:(?:\[[^\]\r\n]+\]|\w+)\.)*(?:\[[^\]\r\n]+\]|\w+)(?:\s+(?:ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase)

    ''' <summary>
    ''' Returns the clause unchanged when it matches rxOrderByCheck and throws ArgumentException
    ''' otherwise. Nothing, an empty string and a string of only spaces all throw, because the
    ''' pattern needs at least one identifier. Every caller invokes it inside its Try block, so the
    ''' ArgumentException reaches that caller's caller wrapped in the method's ApplicationException.
    ''' </summary>
    Private Shared Function CheckedOrderBy(strOrderBy As String) As String
        If strOrderBy Is Nothing OrElse Not rxOrderByCheck.IsMatch(strOrderBy) Then
            Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Returns all rows of the table, unfiltered and in whatever order the server produces, since
    ''' no ORDER BY is sent.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDtPosTillCountDenominations
        ' TraceObject is created outside the Try so that its Using block also covers the Catch
        ' clauses, letting each handler log to it before the exception leaves the method.
        Using ttoTrace As New TraceObject
            Try
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                      "FROM [PosTillCountDenominations]"
                ' Passing stTransaction ties the command to the caller's transaction. When the
                ' connection has a pending local transaction, SqlClient refuses to run a command
                ' that does not carry it, so callers inside a transaction must pass that same
                ' transaction.
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    ' Sixty seconds replaces the SqlCommand default of 30 for the single statement
                    ' that Fill runs.
                    scmCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dt As New clsDtPosTillCountDenominations
                        ' Fill opens the connection itself if it is closed and closes it again
                        ' afterwards, but leaves an already open connection open. When no rows
                        ' exist, an empty table is returned rather than Nothing.
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex_thread As Threading.ThreadAbortException
                ttoTrace.Exception(ex_thread)
                Throw
            Catch ex As Exception
                ttoTrace.Exception(ex)
                ' The original exception is kept as InnerException and its message is copied into
                ' the new one. Callers can therefore catch ApplicationException from any reader
                ' here and still reach the SqlException or ArgumentException underneath.
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Runs the same query as the parameterless GetDataTable with an ORDER BY appended. strOrderBy
    ''' is only the text after ORDER BY, for example "SortIndex, Name".
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDtPosTillCountDenominations
        Using ttoTrace As New TraceObject
            Try
                ' CheckedOrderBy runs while the string is being built, so an invalid clause throws
                ' before the SqlCommand exists and nothing is sent to the server.
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                      "FROM [PosTillCountDenominations]" &
                      " ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dt As New clsDtPosTillCountDenominations
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex_thread As Threading.ThreadAbortException
                ttoTrace.Exception(ex_thread)
                Throw
            Catch ex As Exception
                ttoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtPosTillCountDenominations
        Using ttoTrace As New TraceObject
            Try
                Dim slsWhereClauses As New List(Of String)
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                      "FROM [PosTillCountDenominations]"
                For Each spParam As SqlParameter In aspParams
                    ' The at sign is required because the same name serves as the SQL placeholder
                    ' and, once trimmed, as the column name. This ApplicationException is thrown
                    ' inside the Try, so the general handler catches it and wraps it again.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim strips at signs from both ends, so "@SortIndex" yields column
                    ' [SortIndex]. The name goes between brackets as is, so it has to be a real
                    ' column of the table, or the server rejects the query when Fill runs.
                    slsWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If slsWhereClauses.Count > 0 Then
                    ' The Visual Basic Join turns conditions A and B into "A AND B", so every
                    ' parameter must match for a row to be returned.
                    strSql &= " WHERE " & Join(slsWhereClauses.ToArray, " AND ")
                End If
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' The same SqlParameter objects that named the placeholders supply their
                    ' values. SqlClient rejects a SqlParameter that already belongs to another
                    ' command's parameter collection, so the objects passed in must not be
                    ' attached to any other command.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dt As New clsDtPosTillCountDenominations
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex_thread As Threading.ThreadAbortException
                ttoTrace.Exception(ex_thread)
                Throw
            Catch ex As Exception
                ttoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtPosTillCountDenominations
        Using ttoTrace As New TraceObject
            Try
                Dim slsWhereClauses As New List(Of String)
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                      "FROM [PosTillCountDenominations]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    slsWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If slsWhereClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(slsWhereClauses.ToArray, " AND ")
                End If
                ' ORDER BY must follow WHERE in a SELECT, so it is appended only after the filter
                ' text is complete.
                strSql &= " ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dt As New clsDtPosTillCountDenominations
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex_thread As Threading.ThreadAbortException
                ttoTrace.Exception(ex_thread)
                Throw
            Catch ex As Exception
                ttoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    Friend Shared Function GetDataTableLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtPosTillCountDenominations
        Using ttoTrace As New TraceObject
            Try
                Dim slsWhereClauses As New List(Of String)
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                      "FROM [PosTillCountDenominations]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The test looks at the runtime type of Value, not at DbType or SqlDbType. A
                    ' parameter declared as NVarChar but holding an Integer therefore gets =
                    ' instead of LIKE.
                    If TypeOf spParam.Value Is String Then
                        slsWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        slsWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If slsWhereClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(slsWhereClauses.ToArray, " AND ")
                End If
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dt As New clsDtPosTillCountDenominations
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex_thread As Threading.ThreadAbortException
                ttoTrace.Exception(ex_thread)
                Throw
            Catch ex As Exception
                ttoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Combines the LIKE filtering of GetDataTableLike with a validated ORDER BY placed after the
    ''' WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtPosTillCountDenominations
        Using ttoTrace As New TraceObject
            Try
                Dim slsWhereClauses As New List(Of String)
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                      "FROM [PosTillCountDenominations]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        slsWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        slsWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If slsWhereClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(slsWhereClauses.ToArray, " AND ")
                End If
                strSql &= " ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dt As New clsDtPosTillCountDenominations
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex_thread As Threading.ThreadAbortException
                ttoTrace.Exception(ex_thread)
                Throw
            Catch ex As Exception
                ttoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters on one DenominationID. When the ID is absent, the table comes back with no rows
    ''' rather than throwing.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, intDenominationID As Integer) As clsDtPosTillCountDenominations
        Using ttoTrace As New TraceObject
            Try
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                      "FROM [PosTillCountDenominations]" &
                      " WHERE [DenominationID] = @DenominationID"
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' AddWithValue infers SqlDbType.Int from the Integer argument, matching the
                    ' @DenominationID placeholder in the SQL text.
                    scmCommand.Parameters.AddWithValue("@DenominationID", intDenominationID)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dt As New clsDtPosTillCountDenominations
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex_thread As Threading.ThreadAbortException
                ttoTrace.Exception(ex_thread)
                Throw
            Catch ex As Exception
                ttoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' The ORDER BY applies only to the rows matching one DenominationID, and CheckedOrderBy still
    ''' validates the clause before the command is built.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, intDenominationID As Integer) As clsDtPosTillCountDenominations
        Using ttoTrace As New TraceObject
            Try
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                      "FROM [PosTillCountDenominations]" &
                      " WHERE [DenominationID] = @DenominationID" &
                      " ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddWithValue("@DenominationID", intDenominationID)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dt As New clsDtPosTillCountDenominations
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex_thread As Threading.ThreadAbortException
                ttoTrace.Exception(ex_thread)
                Throw
            Catch ex As Exception
                ttoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same query as the parameterless GetDataTable, but fills a new typed DataSet instead
    ''' of a DataTable, and the wrapped error message names GetDataSet.
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsPosTillCountDenominations
        Using ttoTrace As New TraceObject
            Try
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                      "FROM [PosTillCountDenominations]"
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim ds As New clsDsPosTillCountDenominations
                        ' The table name passed to Fill decides which DataTable receives the rows.
                        ' If the DataSet already has a table called PosTillCountDenominations,
                        ' that table is filled; otherwise Fill creates one with that name.
                        sdaAdapter.Fill(ds, "PosTillCountDenominations")
                        Return ds
                    End Using
                End Using
            Catch ex_thread As Threading.ThreadAbortException
                ttoTrace.Exception(ex_thread)
                Throw
            Catch ex As Exception
                ttoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' The validated ORDER BY sets the order in which rows are added to the DataSet's table.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsPosTillCountDenominations
        Using ttoTrace As New TraceObject
            Try
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                      "FROM [PosTillCountDenominations]" &
                      " ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim ds As New clsDsPosTillCountDenominations
                        sdaAdapter.Fill(ds, "PosTillCountDenominations")
                        Return ds
                    End Using
                End Using
            Catch ex_thread As Threading.ThreadAbortException
                ttoTrace.Exception(ex_thread)
                Throw
            Catch ex As Exception
                ttoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the WHERE clause as the parameter overload of GetDataTable does. An empty parameter
    ''' list puts all rows into the DataSet.
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosTillCountDenominations
        Using ttoTrace As New TraceObject
            Try
                Dim slsWhereClauses As New List(Of String)
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                      "FROM [PosTillCountDenominations]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    slsWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If slsWhereClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(slsWhereClauses.ToArray, " AND ")
                End If
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim ds As New clsDsPosTillCountDenominations
                        sdaAdapter.Fill(ds, "PosTillCountDenominations")
                        Return ds
                    End Using
                End Using
            Catch ex_thread As Threading.ThreadAbortException
                ttoTrace.Exception(ex_thread)
                Throw
            Catch ex As Exception
                ttoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Applies the parameter filter and then the validated ORDER BY, as the parameter overload of
    ''' GetDataTableSort does, and places the result in the DataSet.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosTillCountDenominations
        Using ttoTrace As New TraceObject
            Try
                Dim slsWhereClauses As New List(Of String)
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                      "FROM [PosTillCountDenominations]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    slsWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If slsWhereClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(slsWhereClauses.ToArray, " AND ")
                End If
                strSql &= " ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim ds As New clsDsPosTillCountDenominations
                        sdaAdapter.Fill(ds, "PosTillCountDenominations")
                        Return ds
                    End Using
                End Using
            Catch ex_thread As Threading.ThreadAbortException
                ttoTrace.Exception(ex_thread)
                Throw
            Catch ex As Exception
                ttoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Uses LIKE for String values and = for all others, as GetDataTableLike does, and fills the
    ''' DataSet's PosTillCountDenominations table.
    ''' </summary>
    Friend Shared Function GetDataSetLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosTillCountDenominations
        Using ttoTrace As New TraceObject
            Try
                Dim slsWhereClauses As New List(Of String)
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                      "FROM [PosTillCountDenominations]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        slsWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        slsWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If slsWhereClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(slsWhereClauses.ToArray, " AND ")
                End If
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim ds As New clsDsPosTillCountDenominations
                        sdaAdapter.Fill(ds, "PosTillCountDenominations")
                        Return ds
                    End Using
                End Using
            Catch ex_thread As Threading.ThreadAbortException
                ttoTrace.Exception(ex_thread)
                Throw
            Catch ex As Exception
                ttoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Combines LIKE-or-equality filtering from the parameters, a validated ORDER BY after the
    ''' WHERE clause, and the result in a typed DataSet.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosTillCountDenominations
        Using ttoTrace As New TraceObject
            Try
                Dim slsWhereClauses As New List(Of String)
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                      "FROM [PosTillCountDenominations]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        slsWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        slsWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If slsWhereClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(slsWhereClauses.ToArray, " AND ")
                End If
                strSql &= " ORDER BY " & CheckedOrderBy(strOrderBy)
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim ds As New clsDsPosTillCountDenominations
                        sdaAdapter.Fill(ds, "PosTillCountDenominations")
                        Return ds
                    End Using
                End Using
            Catch ex_thread As Threading.ThreadAbortException
                ttoTrace.Exception(ex_thread)
                Throw
            Catch ex As Exception
                ttoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

End Class
