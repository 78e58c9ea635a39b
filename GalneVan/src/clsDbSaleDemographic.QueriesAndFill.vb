' Reads rows of the SaleDemographic table through ADO.NET SqlClient, always selecting the same
' five columns into a table named SaleDemographic. The GetDataSet and GetRecord families run on a
' connection and transaction the caller owns and return a new clsDsSaleDemographic. The Fill
' families load into a dataset the caller passes, usually over a short-lived connection opened
' from g_strConnectionString. Filtered overloads turn each SqlParameter name into a column name
' and join the conditions with AND, and the Like overloads compare string values with LIKE. Sort
' overloads pass their ORDER BY text through CheckOrderBy, and each query method traces its run
' and rewraps failures as ApplicationException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbSaleDemographic
#Region "Methods"
    ''' <summary>
    ''' Accepts a comma-separated sort list only when each item, after trimming, is one of the five
    ''' selected column names in any letter case. A name may be bracketed, prefixed with the table
    ''' name and a dot, and followed by ASC or DESC. For example "Age DESC, [SaleID]" is returned
    ''' unchanged, while "Name" throws, and so does "Age," because the trailing comma leaves an
    ''' empty item. Only the check uses the trimmed text; the original string is what gets appended
    ''' to the SQL.
    ''' </summary>
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        ' Nothing or an empty string skips the check and falls back to the ID column, since every
        ' caller appends ORDER BY before the returned text.
        If String.IsNullOrEmpty(strOrderBy) Then Return "[SaleDemographicID]"
        ' Splitting on every comma means each item between commas must pass the pattern on its
        ' own.
        For Each strPart As String In strOrderBy.Split(","c)
            If Not Regex.IsMatch(strPart.Trim(), "^(\[?SaleDemographic\]?\.)?\[?(SaleDemographicID|SaleID|IsGroup|Gender|Age)\]?(\s+(ASC|DESC))?$", RegexOptions.IgnoreCase) Then
                ' The message carries the whole sort string. The sort methods call this inside
                ' their Try, so their callers receive it wrapped in a second ApplicationException
                ' by the general catch.
                Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
        Next
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Runs the filtered query on the caller's connection and transaction and returns a new typed
    ''' dataset. Passing no parameters adds no WHERE clause, so the whole table comes back. The
    ''' adapter opens a closed connection itself and restores its state afterwards. When a
    ''' transaction is passed, it must belong to that same connection, or SqlClient refuses the
    ''' command.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleDemographic
        ' The trace object spans the whole call and is disposed on every exit path, including the
        ' rethrows below.
        Using p As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aList As New List(Of String)
                Dim param As SqlParameter
                ' The same five columns appear in every query here, so the results of every
                ' overload share one table shape.
                strSQL = _
                 "SELECT " & _
                    "[SaleDemographicID], " & _
                    "[SaleID], " & _
                    "[IsGroup], " & _
                    "[Gender], " & _
                    "[Age] " & _
                 "FROM [SaleDemographic]"
                ' Each parameter name doubles as a column name: the '@' is stripped to form the
                ' bracketed column, and the full name stays as the placeholder. For @Gender = "F%"
                ' and @Age = 30 the clause becomes WHERE [Gender] LIKE @Gender AND [Age] = @Age.
                For Each param In aspParams
                    ' Without the leading '@', the placeholder would not be a valid SQL Server
                    ' parameter reference, so the name is rejected before any SQL runs.
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    ' Only values whose runtime type is String get LIKE, so % and _ in them act as
                    ' wildcards. Numbers, booleans and DBNull take equality, and under SQL
                    ' Server's default ANSI_NULLS setting a DBNull value matches no rows.
                    If TypeOf param.Value Is String Then
                        aList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & param.ParameterName)
                    Else
                        aList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                    End If
                Next
                ' Joining an empty list would leave a bare WHERE, hence the count check.
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
                End If
                ' The caller's own parameter objects are attached, so their names must match the
                ' placeholders built above. SqlClient also refuses a parameter that another
                ' command's collection already holds.
                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Sixty seconds, against SqlClient's default of thirty.
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmd)
                        ' A fresh typed dataset on each call, so earlier results never mix with
                        ' these.
                        Dim dsDataSet As New clsDsSaleDemographic
                        ' The Return leaves both Using blocks, which disposes the adapter and the
                        ' command but not the dataset handed back.
                        da.Fill(dsDataSet, "SaleDemographic")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unchanged, before the general handler
                ' below can wrap it.
                p.Exception(ex)
                Throw
            Catch ex As Exception
                ' Every other failure, including the '@' check above, is logged and wrapped so the
                ' caller sees the table name and the original message, with the original kept as
                ' InnerException.
                p.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Applies the same filter as GetDataSetLike and adds an ORDER BY that has passed CheckOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleDemographic
        Using p As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aList As New List(Of String)
                Dim param As SqlParameter
                strSQL = _
                 "SELECT " & _
                    "[SaleDemographicID], " & _
                    "[SaleID], " & _
                    "[IsGroup], " & _
                    "[Gender], " & _
                    "[Age] " & _
                 "FROM [SaleDemographic]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    If TypeOf param.Value Is String Then
                        aList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & param.ParameterName)
                    Else
                        aList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                    End If
                Next
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
                End If
                ' ORDER BY must follow WHERE, and CheckOrderBy runs before the command is built,
                ' so a rejected sort string fails without touching the database.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)
                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    ' Placeholders in the WHERE text were built from these same parameter names,
                    ' so the two always agree.
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmd)
                        Dim dsDataSet As New clsDsSaleDemographic
                        da.Fill(dsDataSet, "SaleDemographic")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Fetches the rows whose SaleDemographicID equals the given number, on the caller's connection
    ''' and transaction. An ID with no row gives an empty table rather than an error.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSaleDemographicID As Integer) As clsDsSaleDemographic
        Using p As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = _
                 "SELECT " & _
                    "[SaleDemographicID], " & _
                    "[SaleID], " & _
                    "[IsGroup], " & _
                    "[Gender], " & _
                    "[Age] " & _
                 "FROM [SaleDemographic] " & _
                 "WHERE [SaleDemographicID] = @SaleDemographicID"
                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    ' AddWithValue infers SqlDbType.Int from the Integer argument, so the
                    ' comparison stays integer-typed.
                    cmd.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)
                    Using da As New SqlDataAdapter(cmd)
                        Dim dsDataSet As New clsDsSaleDemographic
                        da.Fill(dsDataSet, "SaleDemographic")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same ID lookup as GetDataSet with the same result shape; only the method name in
    ''' the error message differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSaleDemographicID As Integer) As clsDsSaleDemographic
        Using p As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = _
                 "SELECT " & _
                    "[SaleDemographicID], " & _
                    "[SaleID], " & _
                    "[IsGroup], " & _
                    "[Gender], " & _
                    "[Age] " & _
                 "FROM [SaleDemographic] " & _
                 "WHERE [SaleDemographicID] = @SaleDemographicID"
                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)
                    Using da As New SqlDataAdapter(cmd)
                        Dim dsDataSet As New clsDsSaleDemographic
                        da.Fill(dsDataSet, "SaleDemographic")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetRecord: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleDemographic
        Using p As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aList As New List(Of String)
                Dim param As SqlParameter
                strSQL = _
                 "SELECT " & _
                    "[SaleDemographicID], " & _
                    "[SaleID], " & _
                    "[IsGroup], " & _
                    "[Gender], " & _
                    "[Age] " & _
                 "FROM [SaleDemographic]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    ' Column and placeholder both come from the parameter name; @SaleID yields
                    ' [SaleID] = @SaleID.
                    aList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                Next
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
                End If
                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmd)
                        Dim dsDataSet As New clsDsSaleDemographic
                        da.Fill(dsDataSet, "SaleDemographic")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetRecord: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the same LIKE or equality filter as GetDataSetLike and returns a new typed dataset,
    ''' using the caller's connection and transaction.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleDemographic
        Using p As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aList As New List(Of String)
                Dim param As SqlParameter
                strSQL = _
                 "SELECT " & _
                    "[SaleDemographicID], " & _
                    "[SaleID], " & _
                    "[IsGroup], " & _
                    "[Gender], " & _
                    "[Age] " & _
                 "FROM [SaleDemographic]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    ' The choice follows the value's runtime type, not the column's, so the caller
                    ' picks pattern or exact match by passing a String or not.
                    If TypeOf param.Value Is String Then
                        aList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & param.ParameterName)
                    Else
                        aList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                    End If
                Next
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
                End If
                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmd)
                        Dim dsDataSet As New clsDsSaleDemographic
                        da.Fill(dsDataSet, "SaleDemographic")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetRecord: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole table into the given dataset over a private connection opened from
    ''' g_strConnectionString, outside any transaction. Fill adds rows to an existing
    ''' SaleDemographic table, or creates one from the result schema. If that table has a primary
    ''' key, incoming rows with matching keys update the existing rows instead of duplicating them.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        Using p As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = _
                 "SELECT " & _
                    "[SaleDemographicID], " & _
                    "[SaleID], " & _
                    "[IsGroup], " & _
                    "[Gender], " & _
                    "[Age] " & _
                 "FROM [SaleDemographic]"
                ' The connection lives only for this call; the Using disposes it even when the
                ' query throws, so the explicit Close below runs only on success.
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            da.Fill(dsDataSet, "SaleDemographic")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the whole table in the requested order. CheckOrderBy runs while the SQL string is
    ''' built, so an invalid sort throws before a connection is opened.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        Using p As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = _
                 "SELECT " & _
                    "[SaleDemographicID], " & _
                    "[SaleID], " & _
                    "[IsGroup], " & _
                    "[Gender], " & _
                    "[Age] " & _
                 "FROM [SaleDemographic] " & _
                 "ORDER BY " & CheckOrderBy(strOrderBy)
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            da.Fill(dsDataSet, "SaleDemographic")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Applies an equality-only filter, as the parameter overload of GetRecord does, but loads into
    ''' the caller's dataset over a private connection. Passing no parameters loads every row.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using p As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aList As New List(Of String)
                Dim param As SqlParameter
                strSQL = _
                 "SELECT " & _
                    "[SaleDemographicID], " & _
                    "[SaleID], " & _
                    "[IsGroup], " & _
                    "[Gender], " & _
                    "[Age] " & _
                 "FROM [SaleDemographic]"
                ' All names are checked before the connection opens, so a bad name costs no round
                ' trip to the server.
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    aList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                Next
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
                End If
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60
                        ' The caller's SqlParameter objects are attached directly, so their names
                        ' must be exactly those used in the WHERE text.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            da.Fill(dsDataSet, "SaleDemographic")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using p As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aList As New List(Of String)
                Dim param As SqlParameter
                strSQL = _
                 "SELECT " & _
                    "[SaleDemographicID], " & _
                    "[SaleID], " & _
                    "[IsGroup], " & _
                    "[Gender], " & _
                    "[Age] " & _
                 "FROM [SaleDemographic]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    aList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                Next
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
                End If
                ' ORDER BY has to follow WHERE, so the sort is appended only once the filter text
                ' is complete.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            da.Fill(dsDataSet, "SaleDemographic")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Applies the same filter as GetDataSetLike but loads into the caller's dataset over a private
    ''' connection, with no transaction.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using p As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aList As New List(Of String)
                Dim param As SqlParameter
                strSQL = _
                 "SELECT " & _
                    "[SaleDemographicID], " & _
                    "[SaleID], " & _
                    "[IsGroup], " & _
                    "[Gender], " & _
                    "[Age] " & _
                 "FROM [SaleDemographic]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    ' String values get LIKE so the caller can pass patterns such as "F%"; text
                    ' without wildcards then behaves much like an exact match.
                    If TypeOf param.Value Is String Then
                        aList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & param.ParameterName)
                    Else
                        aList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                    End If
                Next
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
                End If
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            da.Fill(dsDataSet, "SaleDemographic")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the LIKE or equality filter with a checked ORDER BY and loads the result into the
    ''' caller's dataset over a private connection.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using p As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aList As New List(Of String)
                Dim param As SqlParameter
                strSQL = _
                 "SELECT " & _
                    "[SaleDemographicID], " & _
                    "[SaleID], " & _
                    "[IsGroup], " & _
                    "[Gender], " & _
                    "[Age] " & _
                 "FROM [SaleDemographic]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    If TypeOf param.Value Is String Then
                        aList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & param.ParameterName)
                    Else
                        aList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                    End If
                Next
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
                End If
                ' The sort text goes into the SQL verbatim after passing CheckOrderBy, since
                ' column names in ORDER BY cannot be sent as parameters.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            da.Fill(dsDataSet, "SaleDemographic")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the rows with the given ID into the caller's dataset over a private connection.
    ''' Calling it for several IDs gathers their rows in the same table.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal intSaleDemographicID As Integer)
        Using p As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = _
                 "SELECT " & _
                    "[SaleDemographicID], " & _
                    "[SaleID], " & _
                    "[IsGroup], " & _
                    "[Gender], " & _
                    "[Age] " & _
                 "FROM [SaleDemographic] " & _
                 "WHERE [SaleDemographicID] = @SaleDemographicID"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60
                        ' The Integer argument yields an Int parameter, so no string conversion
                        ' takes place.
                        cmd.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)
                        Using da As New SqlDataAdapter(cmd)
                            da.Fill(dsDataSet, "SaleDemographic")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the ID lookup with a checked ORDER BY; the sort only changes anything when the ID
    ''' matches more than one row.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal intSaleDemographicID As Integer)
        Using p As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = _
                 "SELECT " & _
                    "[SaleDemographicID], " & _
                    "[SaleID], " & _
                    "[IsGroup], " & _
                    "[Gender], " & _
                    "[Age] " & _
                 "FROM [SaleDemographic] " & _
                 "WHERE [SaleDemographicID] = @SaleDemographicID " & _
                 "ORDER BY " & CheckOrderBy(strOrderBy)
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)
                        Using da As New SqlDataAdapter(cmd)
                            da.Fill(dsDataSet, "SaleDemographic")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the whole table over a connection the caller supplies, without opening or closing it
    ''' itself; the adapter opens it if it is closed and then restores that state. No transaction is
    ''' set on the command, so SqlClient rejects the call while that connection has a pending local
    ''' transaction.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        Using p As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = _
                 "SELECT " & _
                    "[SaleDemographicID], " & _
                    "[SaleID], " & _
                    "[IsGroup], " & _
                    "[Gender], " & _
                    "[Age] " & _
                 "FROM [SaleDemographic]"
                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    Using da As New SqlDataAdapter(cmd)
                        ' Unlike the other Fill overloads, this one does not dispose the
                        ' connection; its lifetime stays with the caller.
                        da.Fill(dsDataSet, "SaleDemographic")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region
End Class
