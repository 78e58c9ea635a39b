' Reads rows of the PosReceiptOptions table into DataSets through shared methods that differ only
' in where the connection comes from, how the WHERE clause is built and whether an ORDER BY is
' added. GetDataSet and GetRecord run on a caller's connection and transaction and return a new
' clsDsPosReceiptOptions. The Fill family loads into a DataSet the caller supplies, either over a
' connection opened here from modGlobals.g_strConnectionString or over a caller's connection with
' no transaction. Filters are either a fixed pair of ReceiptName and ReceiptOptionName equality
' tests or clauses generated from SqlParameter names, and the Like variants switch string values
' to LIKE. Every method runs inside a modPerformance.TraceObject, passes failures to it, rethrows
' ThreadAbortException unchanged and wraps any other exception in an ApplicationException that
' keeps the original as InnerException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosReceiptOptions

  ''' <summary>
  ''' Returns the rows whose ReceiptName and ReceiptOptionName both equal the arguments, in a new
  ''' DataSet. It runs on the caller's connection and inside stTransaction, so it sees changes
  ''' already made in that transaction. stTransaction may be Nothing only when the connection has no
  ''' pending local transaction.
  ''' </summary>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strReceiptName As String, ByVal strReceiptOptionName As String) As clsDsPosReceiptOptions
    ' The Try sits inside this Using, so the trace object is disposed whether the method leaves by
    ' Return or by a thrown exception.
    Using objPerformance As New modPerformance.TraceObject
      Try
        Const strSQL As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions] WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"

        Using sqlCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          ' Sixty seconds replaces the SqlCommand default of 30 for this query; every command in
          ' this class uses the same value.
          sqlCmd.CommandTimeout = 60

          ' AddWithValue infers the SQL type from the .NET value, so both strings travel as
          ' parameters and are never spliced into the SQL text.
          sqlCmd.Parameters.AddWithValue("@ReceiptName", strReceiptName)
          sqlCmd.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)

          Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
            Dim dsDataSet As New clsDsPosReceiptOptions

            ' The adapter opens the connection itself if it is closed and restores that state
            ' afterwards, so callers may pass an open or closed connection; rows land in the table
            ' named PosReceiptOptions inside the new DataSet.
            sqlDataAdapter.Fill(dsDataSet, "PosReceiptOptions")

            Return dsDataSet
          End Using
        End Using
      Catch exThreadAbort As Threading.ThreadAbortException
        ' A ThreadAbortException is recorded and rethrown as it is, so it reaches the caller with
        ' its own type instead of being wrapped by the general handler below.
        objPerformance.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objPerformance.Exception(ex)
        ' Any other failure, such as a connection, timeout or SQL error, is wrapped with the
        ' method and table named in the message and the original kept as InnerException.
        Throw New ApplicationException("clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Runs the same query as GetDataSet with the same arguments and gives the same result; only the
  ''' method name in the error message differs.
  ''' </summary>
  Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strReceiptName As String, ByVal strReceiptOptionName As String) As clsDsPosReceiptOptions
    Using objPerformance As New modPerformance.TraceObject
      Try
        Const strSQL As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions] WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"

        Using sqlCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          sqlCmd.CommandTimeout = 60

          sqlCmd.Parameters.AddWithValue("@ReceiptName", strReceiptName)
          sqlCmd.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)

          Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
            Dim dsDataSet As New clsDsPosReceiptOptions

            ' Zero matching rows is not an error: the DataSet comes back with no rows in
            ' PosReceiptOptions.
            sqlDataAdapter.Fill(dsDataSet, "PosReceiptOptions")

            Return dsDataSet
          End Using
        End Using
      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformance.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPosReceiptOptions.GetRecord: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosReceiptOptions
    Using objPerformance As New modPerformance.TraceObject
      Try
        Dim strSQL As String
        Dim sp As SqlClient.SqlParameter
        Dim lststrWhere As New List(Of String)

        strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

        For Each sp In aspParams
          ' A name without the prefix is rejected before any SQL runs, because the same name has
          ' to serve as both the column and the placeholder.
          If Not sp.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
          End If

          ' Trim removes @ from both ends, so "@ReceiptName" maps to [ReceiptName]. A name that is
          ' not a column of the table fails on the server and reaches the caller as the wrapped
          ' ApplicationException.
          lststrWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
        Next

        ' With no parameters no WHERE is added and the whole table is returned.
        If lststrWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lststrWhere.ToArray, " AND ")
        End If

        Using sqlCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          sqlCmd.CommandTimeout = 60

          ' The caller's SqlParameter objects are added directly. A SqlParameter can belong to
          ' only one parameter collection at a time, so pass fresh instances to each call.
          sqlCmd.Parameters.AddRange(aspParams)

          Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
            Dim dsDataSet As New clsDsPosReceiptOptions

            sqlDataAdapter.Fill(dsDataSet, "PosReceiptOptions")

            Return dsDataSet
          End Using
        End Using
      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformance.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPosReceiptOptions.GetRecord: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosReceiptOptions
    Using objPerformance As New modPerformance.TraceObject
      Try
        Dim strSQL As String
        Dim sp As SqlClient.SqlParameter
        Dim lststrWhere As New List(Of String)

        strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

        For Each sp In aspParams
          If Not sp.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
          End If

          ' The choice goes by the runtime type of Value, not by the parameter's DbType, so a
          ' number passed as a string is matched with LIKE.
          If TypeOf sp.Value Is String Then
            lststrWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
          Else
            lststrWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
          End If
        Next

        If lststrWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lststrWhere.ToArray, " AND ")
        End If

        Using sqlCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          sqlCmd.CommandTimeout = 60

          sqlCmd.Parameters.AddRange(aspParams)

          Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
            Dim dsDataSet As New clsDsPosReceiptOptions

            sqlDataAdapter.Fill(dsDataSet, "PosReceiptOptions")

            Return dsDataSet
          End Using
        End Using
      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformance.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPosReceiptOptions.GetRecord: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Loads every row of the table into the caller's DataSet over a connection of its own with no
  ''' transaction. Rows are added to whatever the PosReceiptOptions table already holds. When that
  ''' table has a primary key, incoming rows with matching keys update the existing rows instead of
  ''' being added twice.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
    Using objPerformance As New modPerformance.TraceObject
      Try
        Const strSQL As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

        Using sqlConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
          ' The connection is opened and closed here. If an exception skips the Close, the Using
          ' still disposes the connection, so nothing stays open after the call.
          sqlConnection.Open()

          Using sqlCmd As New SqlClient.SqlCommand(strSQL, sqlConnection)
            sqlCmd.CommandTimeout = 60

            Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
              sqlDataAdapter.Fill(dsDataSet, "PosReceiptOptions")
            End Using
          End Using

          sqlConnection.Close()
        End Using
      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformance.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Same as the parameterless Fill, plus an ORDER BY taken from strOrderBy. Nothing or an empty
  ''' string gives ORDER BY (SELECT NULL), which is valid SQL and imposes no particular order.
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
    Using objPerformance As New modPerformance.TraceObject
      Try
        Dim strSQL As String

        ' strOrderBy is appended as SQL text, not as a parameter. It must be a valid ORDER BY
        ' list such as "[ReceiptOptionSortOrder], [ReceiptOptionName]".
        strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using sqlConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
          sqlConnection.Open()

          Using sqlCmd As New SqlClient.SqlCommand(strSQL, sqlConnection)
            sqlCmd.CommandTimeout = 60

            Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
              ' New rows are appended in query order; rows already in the DataTable keep their
              ' positions, so the sort only governs what this call adds.
              sqlDataAdapter.Fill(dsDataSet, "PosReceiptOptions")
            End Using
          End Using

          sqlConnection.Close()
        End Using
      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformance.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Applies the parameter-driven equality filter of GetRecord over a private connection, filling
  ''' the caller's DataSet instead of returning a new one.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
    Using objPerformance As New modPerformance.TraceObject
      Try
        Dim strSQL As String
        Dim sp As SqlClient.SqlParameter
        Dim lststrWhere As New List(Of String)

        strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

        For Each sp In aspParams
          If Not sp.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
          End If

          lststrWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
        Next

        ' An empty parameter list leaves off the WHERE, which makes this call equivalent to the
        ' parameterless Fill.
        If lststrWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lststrWhere.ToArray, " AND ")
        End If

        Using sqlConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
          sqlConnection.Open()

          Using sqlCmd As New SqlClient.SqlCommand(strSQL, sqlConnection)
            sqlCmd.CommandTimeout = 60

            sqlCmd.Parameters.AddRange(aspParams)

            Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
              sqlDataAdapter.Fill(dsDataSet, "PosReceiptOptions")
            End Using
          End Using

          sqlConnection.Close()
        End Using
      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformance.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Equality-filtered, sorted load over a private connection; strOrderBy is raw SQL text, as in
  ''' the other FillSort overloads.
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
    Using objPerformance As New modPerformance.TraceObject
      Try
        Dim strSQL As String
        Dim sp As SqlClient.SqlParameter
        Dim lststrWhere As New List(Of String)

        strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

        For Each sp In aspParams
          If Not sp.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
          End If

          lststrWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
        Next

        If lststrWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lststrWhere.ToArray, " AND ")
        End If

        ' ORDER BY has to follow the WHERE. For example, "[ReceiptOptionSortOrder]" with
        ' @ReceiptName gives ... WHERE [ReceiptName] = @ReceiptName ORDER BY
        ' [ReceiptOptionSortOrder].
        strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using sqlConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
          sqlConnection.Open()

          Using sqlCmd As New SqlClient.SqlCommand(strSQL, sqlConnection)
            sqlCmd.CommandTimeout = 60

            ' Every placeholder written into the WHERE came from one of these parameters, so each
            ' name in the text has a bound value.
            sqlCmd.Parameters.AddRange(aspParams)

            Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
              sqlDataAdapter.Fill(dsDataSet, "PosReceiptOptions")
            End Using
          End Using

          sqlConnection.Close()
        End Using
      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformance.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' LIKE form of the parameter Fill: string values become patterns and other values are compared
  ''' with =, over a private connection into the caller's DataSet.
  ''' </summary>
  Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
    Using objPerformance As New modPerformance.TraceObject
      Try
        Dim strSQL As String
        Dim sp As SqlClient.SqlParameter
        Dim lststrWhere As New List(Of String)

        strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

        For Each sp In aspParams
          If Not sp.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
          End If

          ' A string without % or _ still goes through LIKE and matches ordinary text as equality
          ' would, but [ and ] in the value form character ranges.
          If TypeOf sp.Value Is String Then
            lststrWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
          Else
            lststrWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
          End If
        Next

        If lststrWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lststrWhere.ToArray, " AND ")
        End If

        Using sqlConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
          sqlConnection.Open()

          Using sqlCmd As New SqlClient.SqlCommand(strSQL, sqlConnection)
            sqlCmd.CommandTimeout = 60

            sqlCmd.Parameters.AddRange(aspParams)

            Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
              sqlDataAdapter.Fill(dsDataSet, "PosReceiptOptions")
            End Using
          End Using

          sqlConnection.Close()
        End Using
      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformance.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Combines the FillLike filter with an ORDER BY. With no parameters and an empty strOrderBy, the
  ''' SQL is the bare SELECT followed by ORDER BY (SELECT NULL).
  ''' </summary>
  Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
    Using objPerformance As New modPerformance.TraceObject
      Try
        Dim strSQL As String
        Dim sp As SqlClient.SqlParameter
        Dim lststrWhere As New List(Of String)

        strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

        For Each sp In aspParams
          If Not sp.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
          End If

          If TypeOf sp.Value Is String Then
            lststrWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
          Else
            lststrWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
          End If
        Next

        If lststrWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lststrWhere.ToArray, " AND ")
        End If

        ' The sort is appended only after the optional WHERE, since SQL requires ORDER BY last.
        strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using sqlConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
          sqlConnection.Open()

          Using sqlCmd As New SqlClient.SqlCommand(strSQL, sqlConnection)
            sqlCmd.CommandTimeout = 60

            ' Each string parameter's Value is the LIKE pattern itself, so the caller places any %
            ' or _ wildcards in it.
            sqlCmd.Parameters.AddRange(aspParams)

            Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
              sqlDataAdapter.Fill(dsDataSet, "PosReceiptOptions")
            End Using
          End Using

          sqlConnection.Close()
        End Using
      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformance.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Applies the fixed two-column equality filter from GetDataSet over a private connection into
  ''' the caller's DataSet. Repeated calls with different keys gather rows in the same table.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal strReceiptName As String, ByVal strReceiptOptionName As String)
    Using objPerformance As New modPerformance.TraceObject
      Try
        Const strSQL As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions] WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"

        Using sqlConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
          sqlConnection.Open()

          Using sqlCmd As New SqlClient.SqlCommand(strSQL, sqlConnection)
            sqlCmd.CommandTimeout = 60

            ' Both values are bound as parameters; only the column names are fixed in the SQL
            ' text.
            sqlCmd.Parameters.AddWithValue("@ReceiptName", strReceiptName)
            sqlCmd.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)

            Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
              sqlDataAdapter.Fill(dsDataSet, "PosReceiptOptions")
            End Using
          End Using

          sqlConnection.Close()
        End Using
      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformance.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Same filter as the Fill above, plus an ORDER BY. strOrderBy is appended as text, so it must be
  ''' a valid ORDER BY list for this table.
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal strReceiptName As String, ByVal strReceiptOptionName As String)
    Using objPerformance As New modPerformance.TraceObject
      Try
        Dim strSQL As String

        ' With an empty strOrderBy the text ends in ORDER BY (SELECT NULL); with
        ' "[ReceiptOptionSortOrder] DESC" rows come back with the highest sort order first.
        strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions] WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using sqlConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
          sqlConnection.Open()

          Using sqlCmd As New SqlClient.SqlCommand(strSQL, sqlConnection)
            sqlCmd.CommandTimeout = 60

            sqlCmd.Parameters.AddWithValue("@ReceiptName", strReceiptName)
            sqlCmd.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)

            Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
              sqlDataAdapter.Fill(dsDataSet, "PosReceiptOptions")
            End Using
          End Using

          sqlConnection.Close()
        End Using
      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformance.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Loads the whole table over a connection the caller owns. No transaction is attached, so the
  ''' connection must not have a pending local transaction, because SqlClient rejects a command
  ''' without one on such a connection.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection)
    Using objPerformance As New modPerformance.TraceObject
      Try
        Const strSQL As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

        Using sqlCmd As New SqlClient.SqlCommand(strSQL, scConnection)
          sqlCmd.CommandTimeout = 60

          Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
            ' The adapter opens a closed connection for the call and closes it again but leaves an
            ' open one open; this method never closes or disposes scConnection.
            sqlDataAdapter.Fill(dsDataSet, "PosReceiptOptions")
          End Using
        End Using
      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformance.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Sorted form of the caller-connection Fill, with the same rule against a pending transaction;
  ''' strOrderBy empty again falls back to ORDER BY (SELECT NULL).
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection)
    Using objPerformance As New modPerformance.TraceObject
      Try
        Dim strSQL As String

        ' strOrderBy is raw SQL text here as well.
        strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using sqlCmd As New SqlClient.SqlCommand(strSQL, scConnection)
          sqlCmd.CommandTimeout = 60

          Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
            ' Rows are added to any already in the caller's PosReceiptOptions table, in the order
            ' strOrderBy gives.
            sqlDataAdapter.Fill(dsDataSet, "PosReceiptOptions")
          End Using
        End Using
      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformance.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Applies the parameter-driven equality filter over the caller's connection without a
  ''' transaction. Names must start with @ and match columns, and an empty list returns the whole
  ''' table.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
    Using objPerformance As New modPerformance.TraceObject
      Try
        Dim strSQL As String
        Dim sp As SqlClient.SqlParameter
        Dim lststrWhere As New List(Of String)

        strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

        For Each sp In aspParams
          If Not sp.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
          End If

          lststrWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
        Next

        If lststrWhere.Count > 0 Then
          ' Several parameters narrow the result together because the clauses are joined with AND,
          ' never OR.
          strSQL &= " WHERE " & Join(lststrWhere.ToArray, " AND ")
        End If

        Using sqlCmd As New SqlClient.SqlCommand(strSQL, scConnection)
          sqlCmd.CommandTimeout = 60

          ' As in the other parameter methods, these SqlParameter instances join this command's
          ' collection and should not be passed again to another call.
          sqlCmd.Parameters.AddRange(aspParams)

          Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
            sqlDataAdapter.Fill(dsDataSet, "PosReceiptOptions")
          End Using
        End Using
      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformance.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPosReceiptOptions.Fill: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

End Class
