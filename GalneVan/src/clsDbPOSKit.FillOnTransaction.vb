' Reads and deletes rows of the POSKit table through SqlClient, each method building one SQL
' statement, running it with a five-second timeout and turning any failure into an
' ApplicationException that wraps the original. The Fill variants load the fifteen listed columns
' into a DataSet table named "POSKit": by POSKitID, as the whole table, or filtered by conditions
' built from SqlParameter names. The Sort variants append an ORDER BY that IsSafeOrderBy must
' approve first, and the Like variants test string values with LIKE. The Delete variants either
' open their own connection from g_strConnectionString or use the caller's connection, optionally
' inside the caller's transaction. Apart from g_strConnectionString and the pattern IsSafeOrderBy
' reads, the methods share no state, and each hands caught exceptions to a
' modPerformance.TraceObject before rethrowing.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPOSKit


  ''' <summary>
  ''' Accepts only a comma-separated list of column names, each plain or bracketed, optionally
  ''' dotted and followed by ASC or DESC, so "[PosKitSortOrder] DESC, [ProductCode]" passes, while
  ''' quotes, parentheses, semicolons, hyphens and further words fail. Nothing and the empty string
  ''' fail too, because the pattern needs at least one column name.
  ''' </summary>
  Private Shared Function IsSafeOrderBy(ByVal strOrderBy As String) As Boolean
    ' Column names, brackets, dots, commas, spaces and ASC/DESC only
    Return strOrderBy IsNot Nothing AndAlso Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern)
  End Function

  ''' <summary>
  ''' Loads the rows whose POSKitID equals the key without a transaction, so the connection must not
  ''' have a pending local transaction, or SqlCommand refuses to run. SqlDataAdapter.Fill opens a
  ''' closed connection and closes it afterwards, but leaves an already open one open.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal guidPOSKitID As Guid)
    ' The trace object is disposed when this Using ends, whether the work succeeded or either
    ' catch has rethrown.
    Using ttTrace As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        strSQL = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] WHERE [POSKitID] = @POSKitID"
        Using scCommand As New SqlCommand(strSQL, scConnection)
          ' Five seconds; a query that runs longer raises a SqlException, which the general catch
          ' below wraps.
          scCommand.CommandTimeout = 5
          ' AddWithValue infers uniqueidentifier from the Guid, so the key travels as data and is
          ' never spliced into the SQL text.
          scCommand.Parameters.AddWithValue("@POSKitID", guidPOSKitID)

          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            ' Fill appends to the DataSet table named "POSKit", creating it from the query's
            ' columns if it is absent. If that table has no primary key, two calls for the same
            ' key leave duplicate rows; with a key, matching rows are refreshed instead.
            sdaDataAdapter.Fill(dsDataSet, "POSKit")
          End Using ' sdaDataAdapter
        End Using ' scCommand
      Catch exThread As Threading.ThreadAbortException
        ' Thread aborts are reported and rethrown as themselves ahead of the general catch, so
        ' they are never wrapped in ApplicationException; this catch must stay first.
        ttTrace.Exception(exThread)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        ' Every other failure, such as a timeout or a SQL error, becomes an ApplicationException
        ' whose message carries the original text and whose InnerException keeps the original type
        ' and stack.
        Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Sub

  ''' <summary>
  ''' Runs the same single-key query as the Fill above, plus a caller-supplied ORDER BY that is
  ''' checked before any SQL runs.
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidPOSKitID As Guid)
    Using ttTrace As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        ' The check sits inside the Try, so a rejected value such as "[ProductCode] UP" is caught
        ' below and reaches the caller as "clsDbPOSKit.Fill: Error retrieving data from table
        ' "POSKit": Invalid sort order: [ProductCode] UP", with the first exception as
        ' InnerException.
        If Not IsSafeOrderBy(strOrderBy) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        ' strOrderBy is concatenated as raw text. A name that passes the pattern but is not a
        ' column of POSKit fails at the server instead, and the resulting SqlException is wrapped
        ' below.
        strSQL = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] WHERE [POSKitID] = @POSKitID ORDER BY " & strOrderBy
        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 5
          scCommand.Parameters.AddWithValue("@POSKitID", guidPOSKitID)
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            sdaDataAdapter.Fill(dsDataSet, "POSKit")
          End Using ' sdaDataAdapter
        End Using ' scCommand
      Catch exThread As Threading.ThreadAbortException
        ttTrace.Exception(exThread)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Sub

  ''' <summary>
  ''' Loads the whole POSKit table, with no WHERE clause, inside the caller's transaction; the
  ''' SqlTransaction must belong to scConnection, which SqlClient checks when the command runs.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
    Using ttTrace As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        strSQL = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 5
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            sdaDataAdapter.Fill(dsDataSet, "POSKit")
          End Using ' sdaDataAdapter
        End Using ' scCommand
      Catch exThread As Threading.ThreadAbortException
        ttTrace.Exception(exThread)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Sub

  ''' <summary>
  ''' Loads the whole table inside the caller's transaction, ordered by the validated strOrderBy.
  ''' With "[PosKitSortOrder], [ProductCode]" the rows arrive sorted by sort order, ties broken by
  ''' product code, and are added to the DataTable in that order.
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
    Using ttTrace As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        If Not IsSafeOrderBy(strOrderBy) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        strSQL = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] ORDER BY " & strOrderBy
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 5
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            sdaDataAdapter.Fill(dsDataSet, "POSKit")
          End Using ' sdaDataAdapter
        End Using ' scCommand
      Catch exThread As Threading.ThreadAbortException
        ttTrace.Exception(exThread)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Sub

  ''' <summary>
  ''' Filters by equality on each supplied parameter, taking the column name from the parameter's
  ''' own name; with no parameters the whole table is loaded, as in the transaction-only overload.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
    Using ttTrace As New modPerformance.TraceObject

      Try
        Dim strSQL As String

        ' Holds one "[Column] = @Column" fragment per parameter, joined with AND below.
        Dim lstParts As New List(Of String)


        strSQL = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
        For Each spParam As SqlParameter In aspParams
          ' A name without a leading @ is rejected before any SQL is built, because the same name
          ' serves both as the parameter marker and as the source of the column name.
          If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' Trim removes @ from both ends, so "@ProductCode" yields "[ProductCode] =
          ' @ProductCode"; the brackets let a column name be a reserved word or contain spaces.
          lstParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next ' spParam
        ' Two parameters, @ProductCode and @POSKitIsActive, give " WHERE [ProductCode] =
        ' @ProductCode AND [POSKitIsActive] = @POSKitIsActive"; an empty array adds nothing.
        If lstParts.Count > 0 Then strSQL &= " WHERE " & Join(lstParts.ToArray(), " AND ")
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 5
          ' The caller's SqlParameter objects themselves are attached here, so none may already
          ' belong to another SqlParameterCollection, which AddRange rejects; pass fresh
          ' parameters on each call.
          scCommand.Parameters.AddRange(aspParams)

          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            sdaDataAdapter.Fill(dsDataSet, "POSKit")
          End Using ' sdaDataAdapter
        End Using ' scCommand
      Catch exThread As Threading.ThreadAbortException
        ttTrace.Exception(exThread)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Sub

  ''' <summary>
  ''' Combines the equality filter of the Fill overload above with a validated ORDER BY.
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
    Using ttTrace As New modPerformance.TraceObject

      Try
        Dim strSQL As String

        Dim lstParts As New List(Of String)


        strSQL = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
        For Each spParam As SqlParameter In aspParams
          If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          lstParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next ' spParam
        If lstParts.Count > 0 Then strSQL &= " WHERE " & Join(lstParts.ToArray(), " AND ")
        ' Validation runs after the parameter loop, so when both are wrong, a bad parameter name
        ' is reported before a bad sort order.
        If Not IsSafeOrderBy(strOrderBy) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        ' ORDER BY follows the WHERE clause, or follows FROM [POSKit] directly when no parameters
        ' were given.
        strSQL &= " ORDER BY " & strOrderBy
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 5
          scCommand.Parameters.AddRange(aspParams)

          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            sdaDataAdapter.Fill(dsDataSet, "POSKit")
          End Using ' sdaDataAdapter
        End Using ' scCommand
      Catch exThread As Threading.ThreadAbortException
        ttTrace.Exception(exThread)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Sub

  ''' <summary>
  ''' Works like the equality-filtered Fill, except that string values are matched with LIKE, so the
  ''' caller supplies any wildcards inside the value.
  ''' </summary>
  Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
    Using ttTrace As New modPerformance.TraceObject

      Try
        Dim strSQL As String

        Dim lstParts As New List(Of String)


        strSQL = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
        For Each spParam As SqlParameter In aspParams
          If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' A % or _ in the value acts as a wildcard, so "AB%" matches every value that starts
          ' with AB; Nothing, DBNull, Guid and numeric values all take the = branch, because
          ' TypeOf ... Is String is False for them.
          If TypeOf spParam.Value Is String Then ' If value is a string use like
            lstParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else ' Not string, use '='
            lstParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next ' spParam
        If lstParts.Count > 0 Then strSQL &= " WHERE " & Join(lstParts.ToArray(), " AND ")
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 5
          scCommand.Parameters.AddRange(aspParams)

          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            sdaDataAdapter.Fill(dsDataSet, "POSKit")
          End Using ' sdaDataAdapter
        End Using ' scCommand
      Catch exThread As Threading.ThreadAbortException
        ttTrace.Exception(exThread)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Sub

  ''' <summary>
  ''' Runs FillLike with a validated ORDER BY appended after the WHERE clause, checking parameters
  ''' and sort order in the same order as FillSort.
  ''' </summary>
  Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
    Using ttTrace As New modPerformance.TraceObject

      Try
        Dim strSQL As String

        Dim lstParts As New List(Of String)


        strSQL = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
        For Each spParam As SqlParameter In aspParams
          If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          If TypeOf spParam.Value Is String Then ' If value is a string use like
            lstParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else ' Not string, use '='
            lstParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next ' spParam
        If lstParts.Count > 0 Then strSQL &= " WHERE " & Join(lstParts.ToArray(), " AND ")
        ' A Nothing strOrderBy fails here too, so a caller that needs no sort must use FillLike
        ' instead.
        If Not IsSafeOrderBy(strOrderBy) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        strSQL &= " ORDER BY " & strOrderBy
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 5
          scCommand.Parameters.AddRange(aspParams)

          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            sdaDataAdapter.Fill(dsDataSet, "POSKit")
          End Using ' sdaDataAdapter
        End Using ' scCommand
      Catch exThread As Threading.ThreadAbortException
        ttTrace.Exception(exThread)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Sub

  ''' <summary>
  ''' Runs the same key lookup as the first Fill, but enlisted in the caller's transaction, so it
  ''' sees that transaction's own uncommitted changes to POSKit.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPOSKitID As Guid)
    Using ttTrace As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        strSQL = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] WHERE [POSKitID] = @POSKitID"
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 5
          scCommand.Parameters.AddWithValue("@POSKitID", guidPOSKitID)

          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            sdaDataAdapter.Fill(dsDataSet, "POSKit")
          End Using ' sdaDataAdapter
        End Using ' scCommand
      Catch exThread As Threading.ThreadAbortException
        ttTrace.Exception(exThread)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Sub

  ''' <summary>
  ''' Opens its own connection from g_strConnectionString and deletes by key outside any caller
  ''' transaction, so the delete takes effect immediately. ExecuteNonQuery's row count is discarded,
  ''' so a key that matches nothing completes without error.
  ''' </summary>
  Friend Shared Sub Delete(ByVal guidPOSKitID As Guid)
    Using ttTrace As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        strSQL = "DELETE FROM [POSKit] WHERE [POSKitID] = @POSKitID"

        Using scConnection As New SqlConnection(g_strConnectionString)
          ' Open failures, such as an unreachable server, are caught below and wrapped the same
          ' way as query failures.
          scConnection.Open()

          Using scCommand As New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 5
            scCommand.Parameters.AddWithValue("@POSKitID", guidPOSKitID)
            scCommand.ExecuteNonQuery()
          End Using ' scCommand

          ' Closing before the Using disposes the connection is harmless; if ExecuteNonQuery
          ' throws, this line is skipped and the Using still closes the connection.
          scConnection.Close()
        End Using ' scConnection
      Catch exThread As Threading.ThreadAbortException
        ttTrace.Exception(exThread)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.Delete: Error deleting data from table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Sub

  ''' <summary>
  ''' Deletes every row that matches all the equality conditions, on its own connection; with no
  ''' parameters no WHERE clause is built, so every row of POSKit is deleted.
  ''' </summary>
  Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
    Using ttTrace As New modPerformance.TraceObject

      Try
        Dim strSQL As String

        Dim lstParts As New List(Of String)


        strSQL = "DELETE FROM [POSKit]"
        Using scConnection As New SqlConnection(g_strConnectionString)
          ' The connection is opened before the parameter names are checked, so a bad name is
          ' found after the open, and the Using then closes the connection.
          scConnection.Open()

          For Each spParam As SqlParameter In aspParams
            If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
            lstParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          Next ' spParam
          ' With a single parameter @ProductCode, the statement becomes "DELETE FROM [POSKit]
          ' WHERE [ProductCode] = @ProductCode".
          If lstParts.Count > 0 Then strSQL &= " WHERE " & Join(lstParts.ToArray(), " AND ")
          Using scCommand As New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 5
            scCommand.Parameters.AddRange(aspParams)
            scCommand.ExecuteNonQuery()
          End Using ' scCommand

          scConnection.Close()
        End Using ' scConnection
      Catch exThread As Threading.ThreadAbortException
        ttTrace.Exception(exThread)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.Delete: Error deleting data from table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Sub

  ''' <summary>
  ''' Deletes by key on the caller's connection. It must already be open, because ExecuteNonQuery
  ''' does not open it, and it must have no pending local transaction, or SqlCommand refuses to run
  ''' without one.
  ''' </summary>
  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidPOSKitID As Guid)
    Using ttTrace As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        strSQL = "DELETE FROM [POSKit] WHERE [POSKitID] = @POSKitID"
        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 5
          scCommand.Parameters.AddWithValue("@POSKitID", guidPOSKitID)
          scCommand.ExecuteNonQuery()
        End Using ' scCommand
      Catch exThread As Threading.ThreadAbortException
        ttTrace.Exception(exThread)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.Delete: Error deleting data from table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Sub

  ''' <summary>
  ''' Runs the equality-filtered delete on the caller's open connection without a transaction; an
  ''' empty parameter list deletes the whole table.
  ''' </summary>
  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
    Using ttTrace As New modPerformance.TraceObject

      Try
        Dim strSQL As String

        Dim lstParts As New List(Of String)


        strSQL = "DELETE FROM [POSKit]"
        For Each spParam As SqlParameter In aspParams
          If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          lstParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next ' spParam
        If lstParts.Count > 0 Then strSQL &= " WHERE " & Join(lstParts.ToArray(), " AND ")
        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 5
          scCommand.Parameters.AddRange(aspParams)
          scCommand.ExecuteNonQuery()
        End Using ' scCommand
      Catch exThread As Threading.ThreadAbortException
        ttTrace.Exception(exThread)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.Delete: Error deleting data from table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Sub

  ''' <summary>
  ''' Deletes by key inside the caller's transaction, so the delete becomes permanent only when the
  ''' caller commits, and a rollback restores the row.
  ''' </summary>
  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPOSKitID As Guid)
    Using ttTrace As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        strSQL = "DELETE FROM [POSKit] WHERE [POSKitID] = @POSKitID"
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 5
          scCommand.Parameters.AddWithValue("@POSKitID", guidPOSKitID)
          scCommand.ExecuteNonQuery()
        End Using ' scCommand
      Catch exThread As Threading.ThreadAbortException
        ttTrace.Exception(exThread)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.Delete: Error deleting data from table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Sub

  ''' <summary>
  ''' Runs the filtered delete inside the caller's transaction and, like the other Delete overloads,
  ''' reports no row count. A rollback by the caller undoes it, including the all-rows delete that
  ''' an empty parameter list produces.
  ''' </summary>
  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
    Using ttTrace As New modPerformance.TraceObject

      Try
        Dim strSQL As String

        Dim lstParts As New List(Of String)


        strSQL = "DELETE FROM [POSKit]"
        For Each spParam As SqlParameter In aspParams
          If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          lstParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next ' spParam
        If lstParts.Count > 0 Then strSQL &= " WHERE " & Join(lstParts.ToArray(), " AND ")
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 5
          scCommand.Parameters.AddRange(aspParams)
          scCommand.ExecuteNonQuery()
        End Using ' scCommand
      Catch exThread As Threading.ThreadAbortException
        ttTrace.Exception(exThread)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.Delete: Error deleting data from table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Sub


End Class
