' Loads rows of the PosTillCounts table into a DataSet table named PosTillCounts. A set of shared
' overloads does this, and they differ in four ways: whether they open their own connection or use
' the caller's, whether a transaction is attached, how rows are filtered, and whether an ORDER BY
' is appended. Every overload selects the same six columns, runs with a 60-second command timeout,
' and lets SqlDataAdapter.Fill place the result set into the named table. Filtering overloads turn
' each SqlParameter name into a column condition. Sorting overloads pass the caller's ORDER BY
' text through CheckOrderBy before concatenating it. Failures go to a trace object and are
' rethrown wrapped in ApplicationException, except thread aborts, which are rethrown unchanged.
Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosTillCounts

#Region "Table Adapters (multiple rows)"
    ''' <summary>
    ''' Guards the ORDER BY text, the only caller-supplied string that is concatenated into SQL
    ''' rather than passed as a parameter. It either returns the input untouched or throws, so
    ''' callers can append the result directly after "ORDER BY ".
    ''' </summary>
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        ' The text must be one or more comma-separated column references. Each reference is a
        ' plain word or a [bracketed] name that may contain spaces, optionally dotted, as in
        ' [t].[Count], and may carry ASC or DESC in any letter case. For example, "[Count] DESC,
        ' TillCountID" passes. Nothing, an empty string, or text with quotes, semicolons,
        ' parentheses or other operators throws. The \z anchor rejects even a trailing newline.
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*\z") Then
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' The original string is returned, not a normalised copy, so spacing and case reach the
        ' SQL exactly as supplied.
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Opens its own connection from g_strConnectionString. Filters by the supplied parameters,
    ''' using LIKE for string values and = for all others, then sorts by the validated ORDER BY
    ''' text.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal ParamArray aspParams() As SqlParameter)
        ' The trace object spans the whole call and receives any exception before it leaves the
        ' method.
        Using ts As New modPerformance.TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                    "FROM [PosTillCounts]"

                ' Each parameter becomes one condition. Its name, minus the '@', is taken as the
                ' column name, so parameter names must match PosTillCounts column names exactly or
                ' the query fails at the server.
                Dim aslWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    ' This check throws inside the Try, so the error reaches the caller wrapped by
                    ' the general Catch below, not as a bare ApplicationException.
                    If spParam.ParameterName.StartsWith("@") = False Then _
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Only values whose runtime type is String get LIKE, so a value such as "1%"
                    ' matches patterns, while an Integer value of 5 yields [DenominationID] =
                    ' @DenominationID. A string with no wildcards behaves as an exact match.
                    If TypeOf (spParam.Value) Is String Then
                        aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & _
                            spParam.ParameterName)
                    Else
                        aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & _
                        spParam.ParameterName)
                    End If
                Next

                ' With no parameters, no WHERE is added and every row of the table is loaded.
                ' Conditions are combined with AND only.
                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & String.Join(" AND ", aslWhere.ToArray)
                End If
                ' For example, with @DenominationID = 5 and @fldSalesShiftID = 12, the text
                ' becomes "... FROM [PosTillCounts] WHERE [DenominationID] = @DenominationID AND
                ' [fldSalesShiftID] = @fldSalesShiftID ORDER BY [Count] DESC". An invalid ORDER BY
                ' throws here, before any connection is opened.
                strSql &= " ORDER BY " & CheckOrderBy(strOrderBy)

                ' This connection belongs to this call alone and is disposed by the Using block,
                ' so the method cannot join a caller's transaction.
                Using scConn As New SqlConnection(g_strConnectionString)
                    scConn.Open()

                    Using scCmd As New SqlCommand(strSql, scConn)
                        ' Timeout is in seconds, twice the ADO.NET default of 30.
                        scCmd.CommandTimeout = 60
                        ' The caller's parameter objects are attached directly. ADO.NET rejects a
                        ' SqlParameter that already belongs to another command, so each call needs
                        ' parameter objects not in use elsewhere.
                        scCmd.Parameters.AddRange(aspParams)

                        Using sdaDataReader As New SqlDataAdapter(scCmd)
                            ' Rows go into the DataSet table named PosTillCounts. The table is
                            ' created if absent; otherwise rows are added to what it already
                            ' holds.
                            sdaDataReader.Fill(dsDataSet, "PosTillCounts")
                        End Using
                    End Using

                    ' Reached only on success; on an exception, the Using block's disposal closes
                    ' the connection instead.
                    scConn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown with its own type, so it is not hidden
                ' inside an ApplicationException by the next Catch.
                ts.Exception(ex)
                Throw
            Catch ex As Exception
                ' Any other failure, including the '@' check and CheckOrderBy, is traced and
                ' rewrapped. The original error stays available as InnerException.
                ts.Exception(ex)
                Throw New ApplicationException( _
                   "clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads only the rows whose TillCountID equals the given value, over a connection opened just
    ''' for this call. No match leaves the table with no new rows.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal intTillCountID As Integer)
        Using ts As New modPerformance.TraceObject
            Try
                Dim strSql As String = "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                    "FROM [PosTillCounts] " & _
                    "WHERE [TillCountID] = @TillCountID"

                Using scConn As New SqlConnection(g_strConnectionString)
                    scConn.Open()

                    Using scCmd As New SqlCommand(strSql, scConn)
                        scCmd.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Integer argument, so the key
                        ' is sent as an int parameter.
                        scCmd.Parameters.AddWithValue("@TillCountID", intTillCountID)

                        Using sdaDataReader As New SqlDataAdapter(scCmd)
                            sdaDataReader.Fill(dsDataSet, "PosTillCounts")
                        End Using
                    End Using

                    scConn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ts.Exception(ex)
                Throw
            Catch ex As Exception
                ts.Exception(ex)
                Throw New ApplicationException( _
                   "clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same as the keyed Fill above, plus caller-chosen ordering.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal intTillCountID As Integer)
        Using ts As New modPerformance.TraceObject
            Try
                ' CheckOrderBy runs while the SQL text is built, so bad ordering text throws
                ' before a connection is opened.
                Dim strSql As String = "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                    "FROM [PosTillCounts] " & _
                    "WHERE [TillCountID] = @TillCountID " & _
                    "ORDER BY " & CheckOrderBy(strOrderBy)

                Using scConn As New SqlConnection(g_strConnectionString)
                    scConn.Open()

                    Using scCmd As New SqlCommand(strSql, scConn)
                        scCmd.CommandTimeout = 60
                        scCmd.Parameters.AddWithValue("@TillCountID", intTillCountID)

                        Using sdaDataReader As New SqlDataAdapter(scCmd)
                            sdaDataReader.Fill(dsDataSet, "PosTillCounts")
                        End Using
                    End Using

                    scConn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ts.Exception(ex)
                Throw
            Catch ex As Exception
                ts.Exception(ex)
                Throw New ApplicationException( _
                   "clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads every row over a connection owned by the caller, who is responsible for disposing it.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        Using ts As New modPerformance.TraceObject
            Try
                Dim strSql As String = "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                    "FROM [PosTillCounts]"

                ' SqlDataAdapter.Fill opens a closed connection and closes it again afterwards,
                ' but leaves an already open connection open. The caller's connection state is
                ' therefore unchanged by this call.
                Using scCmd As New SqlCommand(strSql, scConnection)
                    scCmd.CommandTimeout = 60

                    Using sdaDataReader As New SqlDataAdapter(scCmd)
                        sdaDataReader.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ts.Exception(ex)
                Throw
            Catch ex As Exception
                ts.Exception(ex)
                Throw New ApplicationException( _
                   "clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads every row, sorted, over the caller's connection. Only the ORDER BY text varies.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection)
        Using ts As New modPerformance.TraceObject
            Try
                Dim strSql As String = "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                    "FROM [PosTillCounts] " & _
                    "ORDER BY " & CheckOrderBy(strOrderBy)

                Using scCmd As New SqlCommand(strSql, scConnection)
                    scCmd.CommandTimeout = 60

                    Using sdaDataReader As New SqlDataAdapter(scCmd)
                        sdaDataReader.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ts.Exception(ex)
                Throw
            Catch ex As Exception
                ts.Exception(ex)
                Throw New ApplicationException( _
                   "clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Filters over the caller's connection. Unlike the Like variants, every parameter, string or
    ''' not, produces an equality test.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter)
        Using ts As New modPerformance.TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                    "FROM [PosTillCounts]"

                Dim aslWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then _
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A string value here is compared with =, so wildcard characters such as % are
                    ' matched literally.
                    aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & _
                        spParam.ParameterName)
                Next

                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & String.Join(" AND ", aslWhere.ToArray)
                End If

                ' Without a transaction argument, this command fails if the caller's connection
                ' has a pending local transaction, because SqlCommand requires the transaction to
                ' be set in that case.
                Using scCmd As New SqlCommand(strSql, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)

                    Using sdaDataReader As New SqlDataAdapter(scCmd)
                        sdaDataReader.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ts.Exception(ex)
                Throw
            Catch ex As Exception
                ts.Exception(ex)
                Throw New ApplicationException( _
                   "clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality filtering plus sorting over the caller's connection; the WHERE clause is built
    ''' exactly as in the matching Fill overload.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using ts As New modPerformance.TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                    "FROM [PosTillCounts]"

                Dim aslWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then _
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & _
                        spParam.ParameterName)
                Next

                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & String.Join(" AND ", aslWhere.ToArray)
                End If
                ' ORDER BY follows WHERE. When no parameters are supplied, the text reads "FROM
                ' [PosTillCounts] ORDER BY ...".
                strSql &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using scCmd As New SqlCommand(strSql, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)

                    Using sdaDataReader As New SqlDataAdapter(scCmd)
                        sdaDataReader.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ts.Exception(ex)
                Throw
            Catch ex As Exception
                ts.Exception(ex)
                Throw New ApplicationException( _
                   "clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Pattern filtering over the caller's connection, with no sorting, so row order is whatever
    ''' the server returns.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter)
        Using ts As New modPerformance.TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                    "FROM [PosTillCounts]"

                Dim aslWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then _
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The LIKE-or-equals choice depends on the runtime type of each Value, not on
                    ' the parameter's SqlDbType.
                    If TypeOf (spParam.Value) Is String Then
                        aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & _
                            spParam.ParameterName)
                    Else
                        aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & _
                        spParam.ParameterName)
                    End If
                Next

                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & String.Join(" AND ", aslWhere.ToArray)
                End If

                Using scCmd As New SqlCommand(strSql, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)

                    Using sdaDataReader As New SqlDataAdapter(scCmd)
                        sdaDataReader.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ts.Exception(ex)
                Throw
            Catch ex As Exception
                ts.Exception(ex)
                Throw New ApplicationException( _
                   "clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines pattern filtering and validated sorting over the caller's connection.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using ts As New modPerformance.TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                    "FROM [PosTillCounts]"

                Dim aslWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then _
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf (spParam.Value) Is String Then
                        aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & _
                            spParam.ParameterName)
                    Else
                        aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & _
                        spParam.ParameterName)
                    End If
                Next

                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & String.Join(" AND ", aslWhere.ToArray)
                End If
                ' Validated after the WHERE list is built, so an invalid name and an invalid ORDER
                ' BY are both reported through the same wrapping Catch.
                strSql &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using scCmd As New SqlCommand(strSql, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)

                    Using sdaDataReader As New SqlDataAdapter(scCmd)
                        sdaDataReader.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ts.Exception(ex)
                Throw
            Catch ex As Exception
                ts.Exception(ex)
                Throw New ApplicationException( _
                   "clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the rows matching one TillCountID over the caller's connection, whose open or closed
    ''' state the adapter restores afterwards.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, _
            ByVal intTillCountID As Integer)
        Using ts As New modPerformance.TraceObject
            Try
                Dim strSql As String = "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                    "FROM [PosTillCounts] " & _
                    "WHERE [TillCountID] = @TillCountID"

                Using scCmd As New SqlCommand(strSql, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddWithValue("@TillCountID", intTillCountID)

                    Using sdaDataReader As New SqlDataAdapter(scCmd)
                        sdaDataReader.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ts.Exception(ex)
                Throw
            Catch ex As Exception
                ts.Exception(ex)
                Throw New ApplicationException( _
                   "clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Keyed lookup with sorting over the caller's connection.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, ByVal intTillCountID As Integer)
        Using ts As New modPerformance.TraceObject
            Try
                Dim strSql As String = "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                    "FROM [PosTillCounts] " & _
                    "WHERE [TillCountID] = @TillCountID " & _
                    "ORDER BY " & CheckOrderBy(strOrderBy)

                Using scCmd As New SqlCommand(strSql, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddWithValue("@TillCountID", intTillCountID)

                    Using sdaDataReader As New SqlDataAdapter(scCmd)
                        sdaDataReader.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ts.Exception(ex)
                Throw
            Catch ex As Exception
                ts.Exception(ex)
                Throw New ApplicationException( _
                   "clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads every row inside the caller's transaction. The connection must be the one that
    ''' transaction belongs to, and the adapter may read rows the transaction has not yet committed.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction)
        Using ts As New modPerformance.TraceObject
            Try
                Dim strSql As String = "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                    "FROM [PosTillCounts]"

                ' Passing the transaction to the command is what lets it run on a connection with
                ' a pending transaction. The method neither commits nor rolls it back.
                Using scCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60

                    Using sdaDataReader As New SqlDataAdapter(scCmd)
                        sdaDataReader.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ts.Exception(ex)
                Throw
            Catch ex As Exception
                ts.Exception(ex)
                Throw New ApplicationException( _
                   "clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Sorted load of every row within the caller's transaction.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using ts As New modPerformance.TraceObject
            Try
                Dim strSql As String = "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                    "FROM [PosTillCounts] " & _
                    "ORDER BY " & CheckOrderBy(strOrderBy)

                Using scCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60

                    Using sdaDataReader As New SqlDataAdapter(scCmd)
                        sdaDataReader.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ts.Exception(ex)
                Throw
            Catch ex As Exception
                ts.Exception(ex)
                Throw New ApplicationException( _
                   "clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality filtering within the caller's transaction. Parameter names map to columns as in the
    ''' other filtering overloads.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using ts As New modPerformance.TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                    "FROM [PosTillCounts]"

                Dim aslWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then _
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & _
                        spParam.ParameterName)
                Next

                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & String.Join(" AND ", aslWhere.ToArray)
                End If

                Using scCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    ' The parameters join this command's collection, so the same objects cannot be
                    ' reused on another command while this one holds them.
                    scCmd.Parameters.AddRange(aspParams)

                    Using sdaDataReader As New SqlDataAdapter(scCmd)
                        sdaDataReader.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ts.Exception(ex)
                Throw
            Catch ex As Exception
                ts.Exception(ex)
                Throw New ApplicationException( _
                   "clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality filtering plus validated sorting within the caller's transaction.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter)
        Using ts As New modPerformance.TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                    "FROM [PosTillCounts]"

                Dim aslWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then _
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & _
                        spParam.ParameterName)
                Next

                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & String.Join(" AND ", aslWhere.ToArray)
                End If
                ' The ORDER BY comes last, after any WHERE, and throws before the command is
                ' created if invalid.
                strSql &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using scCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)

                    Using sdaDataReader As New SqlDataAdapter(scCmd)
                        sdaDataReader.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ts.Exception(ex)
                Throw
            Catch ex As Exception
                ts.Exception(ex)
                Throw New ApplicationException( _
                   "clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Pattern filtering within the caller's transaction: string-valued parameters use LIKE, all
    ''' others use =.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using ts As New modPerformance.TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                    "FROM [PosTillCounts]"

                Dim aslWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then _
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' For example, a String value "5%" gives [DenominationID] LIKE
                    ' @DenominationID, while an Integer 5 gives [DenominationID] =
                    ' @DenominationID.
                    If TypeOf (spParam.Value) Is String Then
                        aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & _
                            spParam.ParameterName)
                    Else
                        aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & _
                        spParam.ParameterName)
                    End If
                Next

                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & String.Join(" AND ", aslWhere.ToArray)
                End If

                ' The command joins the caller's transaction. Rows read here reflect that
                ' transaction's uncommitted changes.
                Using scCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)

                    Using sdaDataReader As New SqlDataAdapter(scCmd)
                        sdaDataReader.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ts.Exception(ex)
                Throw
            Catch ex As Exception
                ts.Exception(ex)
                Throw New ApplicationException( _
                   "clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region
End Class
