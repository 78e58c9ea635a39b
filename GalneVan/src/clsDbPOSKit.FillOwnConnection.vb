' Loads rows of the POSKit table into a caller-supplied DataSet, always under the DataTable name
' "POSKit" and always with the same fifteen-column SELECT. The overloads differ along three lines.
' The filter can be none, the POSKitID key, equality on columns named by the parameters, or LIKE
' for string-valued parameters. The ORDER BY text can be absent or appended as given. The
' connection is either opened here from g_strConnectionString or supplied by the caller and left
' as found. Every method runs inside a modPerformance.TraceObject and turns any failure except a
' thread abort into an ApplicationException that carries the original as its inner exception. The
' methods are Shared and keep no state between calls.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPOSKit

#Region "Public Procedures"

    ''' <summary>
    ''' Reads every POSKit row, sorted by strOrderBy, which goes into the SQL verbatim after ORDER
    ''' BY, so it must be valid column-list text such as "[PosKitSortOrder], [POSKitDescription]
    ''' DESC"; an empty string leaves a dangling ORDER BY that the server rejects, and that surfaces
    ''' as the ApplicationException below.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, strOrderBy As String)

        ' The trace object is scoped by Using, so it is disposed on every exit path, including
        ' when an exception leaves the Try block.
        Using objTrace As New modPerformance.TraceObject()
            Try
                ' The adapter maps these columns by name onto the DataTable, so changing a name
                ' here changes the table shape that every caller of this overload sees.
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] ORDER BY " & strOrderBy

                'SELECT POSKit data
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is opened before Fill; an adapter that finds its connection
                    ' already open leaves it open, so closing it stays the job of this block.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' A five-second limit, well under the 30-second default; a slower query
                        ' raises a SqlException, which the general Catch below wraps.
                        scCommand.CommandTimeout = 5
                        Using sdaDataAdaptor As New SqlDataAdapter(scCommand)
                            ' Fill creates the "POSKit" DataTable in dsDataSet on first use;
                            ' calling again with the same DataSet adds the rows to that table
                            ' rather than replacing them.
                            sdaDataAdaptor.Fill(dsDataSet, "POSKit")
                        End Using
                    End Using
                    ' Closes the connection before the Using block ends; if Open or Fill throws
                    ' first, disposal at End Using still releases it.
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' Thread aborts are recorded and rethrown as themselves. This clause must stay
                ' ahead of the general one, because VB tests Catch clauses in order and the
                ' general clause would otherwise wrap the abort.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every other failure, including SQL errors and timeouts, is recorded and rethrown
                ' with the original as InnerException; the prefix is the same text in every
                ' overload, so the inner exception and stack trace show which call failed.
                Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Returns the POSKit rows whose columns equal the given parameters, with one equality test per
    ''' parameter, all combined with AND; the column tested is taken from each parameter's own name.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String
                ' Collects one condition string per parameter; the list is joined only after every
                ' name has passed the check.
                Dim aWhereParts As New List(Of String)

                'build the select SQL statement
                strSQL = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"

                'build the WHERE parts optionaly use parameters
                For Each spParam As SqlParameter In aspParams
                    ' Names are checked before any SQL is sent, so a bad name fails without
                    ' reaching the server; this ApplicationException is itself caught by the
                    ' general Catch below, so callers see it wrapped behind the "clsDbPOSKit.Fill"
                    ' prefix.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Trim removes '@' from both ends, so "@ProductCode" yields "[ProductCode] =
                    ' @ProductCode"; the name must therefore match a POSKit column exactly, or the
                    ' server reports an invalid column name.
                    aWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters, no WHERE clause is added and every row is returned. If the
                ' caller passes Nothing as the array itself, For Each throws, and that error
                ' arrives wrapped as an ApplicationException.
                If aWhereParts.Count > 0 Then
                    ' For example, @ProductCode and @POSKitIsActive give " WHERE [ProductCode] =
                    ' @ProductCode AND [POSKitIsActive] = @POSKitIsActive"; there is no way to
                    ' express OR here.
                    strSQL &= " WHERE " & Join(aWhereParts.ToArray, " AND ")
                End If

                'SELECT POSKit data
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Each call opens its own connection from the global connection string.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' The same parameter objects both named the placeholders above and now
                        ' supply their values, so names and values cannot drift apart; a
                        ' SqlParameter may sit in only one collection at a time, so pass objects
                        ' not already attached to another command.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdaptor As New SqlDataAdapter(scCommand)
                            ' Rows go into the "POSKit" DataTable in dsDataSet, which is created
                            ' if it does not exist yet.
                            sdaDataAdaptor.Fill(dsDataSet, "POSKit")
                        End Using
                    End Using
                    ' Released here on success; on failure, disposal at End Using releases it.
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Same equality filter as the parameter overload of Fill, followed by the caller's ORDER BY
    ''' text.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String
                Dim aWhereParts As New List(Of String)

                'build the select SQL statement
                strSQL = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"

                'build the WHERE parts optionaly use parameters
                For Each spParam As SqlParameter In aspParams
                    ' A name without a leading '@' stops the call here, before the connection is
                    ' opened.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The column is derived from the parameter name, e.g. "@POSKitIsActive"
                    ' becomes "[POSKitIsActive] = @POSKitIsActive".
                    aWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aWhereParts.Count > 0 Then
                    ' The WHERE clause is appended before ORDER BY, because T-SQL requires that
                    ' order.
                    strSQL &= " WHERE " & Join(aWhereParts.ToArray, " AND ")
                End If

                ' With @ProductCode and strOrderBy "[PosKitSortOrder]" the tail becomes " WHERE
                ' [ProductCode] = @ProductCode ORDER BY [PosKitSortOrder]"; with no parameters it
                ' is just " ORDER BY [PosKitSortOrder]".
                strSQL &= " ORDER BY " & strOrderBy

                'SELECT POSKit data
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' The values are bound under the same names that were written into the
                        ' WHERE clause.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdaptor As New SqlDataAdapter(scCommand)
                            ' The result keeps the order produced by the ORDER BY text.
                            sdaDataAdaptor.Fill(dsDataSet, "POSKit")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Like the parameter overload of Fill, except that string-valued parameters are matched with
    ''' LIKE, so callers can pass wildcard patterns.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String
                Dim aWhereParts As New List(Of String)

                'build the select SQL statement
                strSQL = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"

                'build the WHERE parts optionaly use parameters
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The choice depends on the runtime type of Value, not on SqlDbType. A String
                    ' value gives LIKE. A number, Guid, Boolean, date, Nothing or DBNull gives
                    ' "=". The caller supplies the wildcards, so the value "AB%" with @ProductCode
                    ' gives "[ProductCode] LIKE @ProductCode" and matches codes that start with
                    ' AB.
                    If TypeOf spParam.Value Is String Then
                        aWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Non-string values fall back to the same exact comparison that the plain
                        ' Fill uses.
                        aWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aWhereParts.Count > 0 Then
                    ' Mixed conditions are joined with AND as well, e.g. "[ProductCode] LIKE
                    ' @ProductCode AND [POSKitIsActive] = @POSKitIsActive".
                    strSQL &= " WHERE " & Join(aWhereParts.ToArray, " AND ")
                End If

                'SELECT POSKit data
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' Any wildcard characters travel inside the parameter value; only the
                        ' operator is written into the SQL text.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdaptor As New SqlDataAdapter(scCommand)
                            sdaDataAdaptor.Fill(dsDataSet, "POSKit")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Combines the LIKE-or-equality filter of FillLike with the caller's ORDER BY text.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String
                Dim aWhereParts As New List(Of String)

                'build the select SQL statement
                strSQL = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"

                'build the WHERE parts optionaly use parameters
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' String values, such as a pattern "%kit%", give LIKE; every other value type
                    ' gives "=".
                    If TypeOf spParam.Value Is String Then
                        aWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aWhereParts.Count > 0 Then
                    strSQL &= " WHERE " & Join(aWhereParts.ToArray, " AND ")
                End If

                ' ORDER BY is appended after the WHERE clause; strOrderBy must be non-empty valid
                ' column text.
                strSQL &= " ORDER BY " & strOrderBy

                'SELECT POSKit data
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' The bound values line up with the placeholders, since both come from the
                        ' same ParameterName.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdaptor As New SqlDataAdapter(scCommand)
                            sdaDataAdaptor.Fill(dsDataSet, "POSKit")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Fetches the row whose key equals guidPOSKitID; the filter is fixed in the SQL text rather
    ''' than built from parameters.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidPOSKitID As Guid)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] WHERE [POSKitID] = @POSKitID"

                'SELECT POSKit data
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' AddWithValue infers the SQL type from the Guid, so the comparison is
                        ' made as uniqueidentifier.
                        scCommand.Parameters.AddWithValue("@POSKitID", guidPOSKitID)

                        Using sdaDataAdaptor As New SqlDataAdapter(scCommand)
                            ' If no row matches, the DataTable is still created if absent, but no
                            ' rows are added.
                            sdaDataAdaptor.Fill(dsDataSet, "POSKit")
                        End Using
                    End Using
                    ' Released here on success, or by disposal if an earlier step threw.
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Key lookup with the caller's ORDER BY text appended after the fixed WHERE clause.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, strOrderBy As String, ByVal guidPOSKitID As Guid)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] WHERE [POSKitID] = @POSKitID ORDER BY " & strOrderBy

                'SELECT POSKit data
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' The key is bound under the @POSKitID placeholder, whose name is fixed in
                        ' the SQL text.
                        scCommand.Parameters.AddWithValue("@POSKitID", guidPOSKitID)

                        Using sdaDataAdaptor As New SqlDataAdapter(scCommand)
                            sdaDataAdaptor.Fill(dsDataSet, "POSKit")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Reads every POSKit row over the caller's connection. This method never opens, closes or
    ''' disposes that connection, so it must not be Nothing and its lifetime stays with the caller.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"

                'SELECT POSKit data
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Only the command is created here; the command timeout still applies while it
                    ' runs on the borrowed connection.
                    scCommand.CommandTimeout = 5

                    Using sdaDataAdaptor As New SqlDataAdapter(scCommand)
                        ' Fill opens a closed connection and closes it again afterwards; a
                        ' connection the caller already opened stays open after the call.
                        sdaDataAdaptor.Fill(dsDataSet, "POSKit")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Reads every row in strOrderBy order over the caller's connection, leaving its open or closed
    ''' state as it found it.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, strOrderBy As String, ByVal scConnection As SqlConnection)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] ORDER BY " & strOrderBy

                'SELECT POSKit data
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    Using sdaDataAdaptor As New SqlDataAdapter(scCommand)
                        ' The rows are added to the "POSKit" table in the DataSet, which is
                        ' created on first use.
                        sdaDataAdaptor.Fill(dsDataSet, "POSKit")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Equality filter built from the parameter names, run on the caller's connection rather than a
    ''' new one.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String
                Dim aWhereParts As New List(Of String)

                'build the select SQL statement
                strSQL = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"

                'build the WHERE parts optionaly use parameters
                For Each spParam As SqlParameter In aspParams
                    ' A name without a leading '@' fails here, with nothing sent over the caller's
                    ' connection.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' For example, "@ProductCode" becomes "[ProductCode] = @ProductCode"; every
                    ' parameter adds one more AND term.
                    aWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aWhereParts.Count > 0 Then
                    strSQL &= " WHERE " & Join(aWhereParts.ToArray, " AND ")
                End If

                'SELECT POSKit data
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    ' Parameters are attached to a command that lives only for this call; each
                    ' SqlParameter object can belong to one collection at a time.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdaptor As New SqlDataAdapter(scCommand)
                        ' The connection's state after the call matches its state before, because
                        ' the adapter closes only what it opened itself.
                        sdaDataAdaptor.Fill(dsDataSet, "POSKit")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Equality filter plus ORDER BY, run on the caller's connection.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, strOrderBy As String, ByVal scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String
                Dim aWhereParts As New List(Of String)

                'build the select SQL statement
                strSQL = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"

                'build the WHERE parts optionaly use parameters
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    aWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aWhereParts.Count > 0 Then
                    strSQL &= " WHERE " & Join(aWhereParts.ToArray, " AND ")
                End If

                ' The sort text follows the optional WHERE clause, so an empty parameter list
                ' still yields a valid query.
                strSQL &= " ORDER BY " & strOrderBy

                'SELECT POSKit data
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    ' Values are bound under the names already written into the WHERE clause.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdaptor As New SqlDataAdapter(scCommand)
                        sdaDataAdaptor.Fill(dsDataSet, "POSKit")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' LIKE-for-strings filter run on the caller's connection, which this method does not own.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String
                Dim aWhereParts As New List(Of String)

                'build the select SQL statement
                strSQL = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"

                'build the WHERE parts optionaly use parameters
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Same rule as the other LIKE overloads: a String value gives LIKE with the
                    ' caller's wildcards, and anything else gives an exact match.
                    If TypeOf spParam.Value Is String Then
                        aWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aWhereParts.Count > 0 Then
                    strSQL &= " WHERE " & Join(aWhereParts.ToArray, " AND ")
                End If

                'SELECT POSKit data
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    ' The patterns travel as parameter values; the SQL text contains only the
                    ' placeholders.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdaptor As New SqlDataAdapter(scCommand)
                        sdaDataAdaptor.Fill(dsDataSet, "POSKit")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' LIKE-for-strings filter plus ORDER BY, run on the caller's connection.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, strOrderBy As String, ByVal scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String
                Dim aWhereParts As New List(Of String)

                'build the select SQL statement
                strSQL = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"

                'build the WHERE parts optionaly use parameters
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' For example, @POSKitDescription = "%gift%" gives "[POSKitDescription] LIKE
                    ' @POSKitDescription", while @POSKitIsActive = True gives "[POSKitIsActive] =
                    ' @POSKitIsActive".
                    If TypeOf spParam.Value Is String Then
                        aWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aWhereParts.Count > 0 Then
                    strSQL &= " WHERE " & Join(aWhereParts.ToArray, " AND ")
                End If

                ' Appended last so the statement reads SELECT … FROM … WHERE … ORDER BY ….
                strSQL &= " ORDER BY " & strOrderBy

                'SELECT POSKit data
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdaptor As New SqlDataAdapter(scCommand)
                        ' A closed connection is opened and closed again by the adapter; an open
                        ' one is left open for the caller.
                        sdaDataAdaptor.Fill(dsDataSet, "POSKit")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

End Class
