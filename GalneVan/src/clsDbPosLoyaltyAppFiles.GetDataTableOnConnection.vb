' Reads rows from the PosLoyaltyAppFiles table on a caller-supplied SqlConnection and returns them
' as a single typed row, a typed data table or a typed data set. The methods differ in how the
' WHERE clause is built: by primary key, by exact match on SqlParameter names, or by LIKE for
' string values. Some methods also add an ORDER BY clause. Every method follows the same steps:
' build the SQL text, run it through a SqlDataAdapter with a 60-second timeout, pass any failure
' to a TraceObject, and rethrow it. The adapter opens and closes the connection itself if it is
' closed, so callers may pass either an open or a closed connection.
Partial Public NotInheritable Class clsDbPosLoyaltyAppFiles

#Region "Read Queries"

  ''' <summary>
  ''' Gets one datarow from the table "PosLoyaltyAppFiles" given one or more "Like" parameters
  ''' </summary>
  Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrPosLoyaltyAppFiles
    ' The trace object wraps the whole method, including the Return, so it is disposed only after
    ' the result is handed back or an exception leaves the method.
    Using traceObj As New TraceObject
      ' Stays Nothing when no row matches, and that Nothing is what the caller receives.
      Dim drData As clsDrPosLoyaltyAppFiles = Nothing
      Try
        Dim strConditions As New List(Of String)
        ' The column list is written out and never changes, and filter conditions are appended
        ' after it, so the column order in the result is the same for every filter.
        Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
        For Each spParam In aspParams
          ' Each parameter name must start with '@' because the same name is used both as the SQL
          ' placeholder and, with the '@' stripped, as the column name. This throw is inside the
          ' Try, so the caller sees it wrapped in the outer ApplicationException.
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' String values are matched with LIKE, and the value is sent unchanged, so the caller
          ' must include any % or _ wildcards. For example, @FileName = "a%" matches every file
          ' name starting with "a", while "a" alone matches only an exact "a".
          If TypeOf spParam.Value Is String Then
            ' Trim removes '@' from both ends of the name, so a parameter named "@FileName"
            ' becomes the condition "[FileName] LIKE @FileName".
            strConditions.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
          Else
            ' Values that are not strings, such as a Guid for @PosLoyaltyAppFileID, get an
            ' equality test instead of LIKE.
            strConditions.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
          End If
        Next
        ' Conditions are joined with AND, so every parameter must match. With no parameters there
        ' is no WHERE clause, and the query reads the whole table.
        If strConditions.Count > 0 Then strSql &= " WHERE " & Join(strConditions.ToArray, " AND ")
        Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
          ' Raises the timeout above the SqlCommand default of 30 seconds, because the selected
          ' rows include the FileData column.
          scmdCommand.CommandTimeout = 60   ' in seconds
          ' Add parameters values
          scmdCommand.Parameters.AddRange(aspParams)
          ' The adapter runs the command that already holds the caller's parameters. Fill opens a
          ' closed connection and closes it again afterwards, but leaves an open connection open.
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
            Using dtData As New clsDtPosLoyaltyAppFiles
              sdaAdapter.Fill(dtData)
              If dtData.Rows.Count > 0 Then
                ' Only the first row is kept. The query has no ORDER BY, so if several rows match,
                ' which one comes first is not defined.
                drData = dtData.Rows(0)
              End If
            End Using
          End Using
        End Using
      Catch exp As Threading.ThreadAbortException
        ' A ThreadAbortException is traced and rethrown unchanged rather than wrapped, so its type
        ' is kept for code further up the stack.
        traceObj.Exception(exp)
        Throw
      Catch exp As Exception
        traceObj.Exception(exp)
        ' Every other failure is wrapped in an ApplicationException whose message adds a
        ' table-specific prefix, with the original exception kept as InnerException.
        Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataRow: Error retrieving data from table ""PosLoyaltyAppFiles"": " & exp.Message, exp)
      End Try

      ' Returns either the first matching row or Nothing. Callers must check for Nothing before
      ' reading columns.
      Return drData

    End Using
  End Function

  ''' <summary>
  ''' Gets one datarow from the table "PosLoyaltyAppFiles" given a primary key value
  ''' </summary>
  Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection _
    , ByVal guidPosLoyaltyAppFileID As Guid) As clsDrPosLoyaltyAppFiles
    Using traceObj As New TraceObject
      Dim drData As clsDrPosLoyaltyAppFiles = Nothing
      Try
        ' The SQL text is fixed, and the key is passed only as a parameter, so the statement text
        ' is the same for every call.
        Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"
        Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scmdCommand.CommandTimeout = 60   ' in seconds
          ' AddWithValue sets the parameter type from the Guid value, so the key is compared as a
          ' uniqueidentifier.
          scmdCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
            Using dtData As New clsDtPosLoyaltyAppFiles
              sdaAdapter.Fill(dtData)
              If dtData.Rows.Count > 0 Then
                ' The typed table is disposed when its Using ends, but the row taken from it is
                ' still returned to the caller.
                drData = dtData.Rows(0)
              End If
            End Using
          End Using
        End Using
      Catch exp As Threading.ThreadAbortException
        traceObj.Exception(exp)
        Throw
      Catch exp As Exception
        traceObj.Exception(exp)
        Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataRow: Error retrieving data from table ""PosLoyaltyAppFiles"": " & exp.Message, exp)
      End Try

      ' Returns Nothing when no row has the given key, unlike the GetDataTable overloads, which
      ' return an empty table.
      Return drData

    End Using
  End Function

  ''' <summary>
  ''' Gets "PosLoyaltyAppFiles" datatable containing all records in the table
  ''' </summary>
  Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As clsDtPosLoyaltyAppFiles
    Using traceObj As New TraceObject
      ' Assigned only inside the Try. Every path that leaves the Try without assigning it throws,
      ' so the Return below always reads a value that was set.
      Dim dtData As clsDtPosLoyaltyAppFiles
      Try
        Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
        Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scmdCommand.CommandTimeout = 60   ' in seconds
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
            dtData = New clsDtPosLoyaltyAppFiles
            ' With no rows in the table, this still returns an empty typed table rather than
            ' Nothing.
            sdaAdapter.Fill(dtData)
          End Using
        End Using
      Catch exp As Threading.ThreadAbortException
        traceObj.Exception(exp)
        Throw
      Catch exp As Exception
        traceObj.Exception(exp)
        ' Uses the same wrapping rule as the other methods: the inner exception is kept and the
        ' message gets a method-specific prefix.
        Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data from table ""PosLoyaltyAppFiles"": " & exp.Message, exp)
      End Try

      Return dtData

    End Using
  End Function

  ''' <summary>
  ''' Gets "PosLoyaltyAppFiles" datatable containing all records in the table and sorted as requested
  ''' </summary>
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String _
    , ByVal scConnection As SqlClient.SqlConnection) As clsDtPosLoyaltyAppFiles
    Using traceObj As New TraceObject
      Dim dtData As clsDtPosLoyaltyAppFiles
      Try
        ' strOrderBy is appended verbatim as SQL text, so it must be a valid ORDER BY list for
        ' these columns, e.g. "[FileName] DESC".
        Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scmdCommand.CommandTimeout = 60   ' in seconds
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
            dtData = New clsDtPosLoyaltyAppFiles
            ' Rows arrive in the order given by strOrderBy. Fill adds them to the new table in
            ' that order.
            sdaAdapter.Fill(dtData)
          End Using
        End Using
      Catch exp As Threading.ThreadAbortException
        traceObj.Exception(exp)
        Throw
      Catch exp As Exception
        traceObj.Exception(exp)
        Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data from table ""PosLoyaltyAppFiles"": " & exp.Message, exp)
      End Try

      Return dtData

    End Using
  End Function

  ''' <summary>
  ''' Gets "PosLoyaltyAppFiles" datatable containing the records matching the provided parameters
  ''' </summary>
  Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection _
    , ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosLoyaltyAppFiles
    Using traceObj As New TraceObject
      Dim dtData As clsDtPosLoyaltyAppFiles
      Try
        Dim strConditions As New List(Of String)
        Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' In this overload every value, strings included, is compared with "=". The Like methods
          ' are the ones that switch to LIKE.
          strConditions.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
        Next
        ' For example, the parameters @FileName and @PosLoyaltyAppFileID produce "WHERE [FileName]
        ' = @FileName AND [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID".
        If strConditions.Count > 0 Then strSql &= " WHERE " & Join(strConditions.ToArray, " AND ")
        Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scmdCommand.CommandTimeout = 60   ' in seconds
          ' Add parameters values
          scmdCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
            dtData = New clsDtPosLoyaltyAppFiles
            ' Returns an empty typed table, not Nothing, when no row matches every condition.
            sdaAdapter.Fill(dtData)
          End Using
        End Using
      Catch exp As Threading.ThreadAbortException
        traceObj.Exception(exp)
        Throw
      Catch exp As Exception
        traceObj.Exception(exp)
        Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data from table ""PosLoyaltyAppFiles"": " & exp.Message, exp)
      End Try

      Return dtData

    End Using
  End Function

  ''' <summary>
  ''' Gets "PosLoyaltyAppFiles" datatable containing the records matching the provided parameters and sorted as requested
  ''' </summary>
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String _
    , ByVal scConnection As SqlClient.SqlConnection _
    , ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosLoyaltyAppFiles
    Using traceObj As New TraceObject
      Dim dtData As clsDtPosLoyaltyAppFiles
      Try
        Dim strConditions As New List(Of String)
        Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' Builds the same exact-match conditions as the unsorted overload, so the two differ
          ' only in the ORDER BY clause.
          strConditions.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
        Next
        ' The WHERE clause must be appended before the ORDER BY below, because SQL requires that
        ' order of clauses.
        If strConditions.Count > 0 Then strSql &= " WHERE " & Join(strConditions.ToArray, " AND ")
        ' strOrderBy is added as SQL text after the filter. An empty or Nothing value falls back
        ' to "(SELECT NULL)", which means no defined order.
        strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scmdCommand.CommandTimeout = 60   ' in seconds
          ' Add parameters values
          scmdCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
            dtData = New clsDtPosLoyaltyAppFiles
            ' The caller's parameters are attached to this command before Fill runs, so each
            ' placeholder in the WHERE text has a value.
            sdaAdapter.Fill(dtData)
          End Using
        End Using
      Catch exp As Threading.ThreadAbortException
        traceObj.Exception(exp)
        Throw
      Catch exp As Exception
        traceObj.Exception(exp)
        Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data from table ""PosLoyaltyAppFiles"": " & exp.Message, exp)
      End Try

      Return dtData

    End Using
  End Function

  ''' <summary>
  ''' Gets "PosLoyaltyAppFiles" datatable containing the records matching the provided "Like" parameters
  ''' </summary>
  Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection _
    , ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosLoyaltyAppFiles
    Using traceObj As New TraceObject
      Dim dtData As clsDtPosLoyaltyAppFiles
      Try
        Dim strConditions As New List(Of String)
        Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' Same rule as GetDataRowLike: a String value selects LIKE, any other value selects "=",
          ' and each condition is chosen per parameter, so one call can mix both.
          If TypeOf spParam.Value Is String Then
            strConditions.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
          Else
            ' For example, a Guid passed as @PosLoyaltyAppFileID gives "[PosLoyaltyAppFileID] =
            ' @PosLoyaltyAppFileID" even in this Like method.
            strConditions.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
          End If
        Next
        ' With no parameters there is no WHERE clause, so every row of the table is returned.
        If strConditions.Count > 0 Then strSql &= " WHERE " & Join(strConditions.ToArray, " AND ")
        Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scmdCommand.CommandTimeout = 60   ' in seconds
          ' Add parameters values
          scmdCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
            dtData = New clsDtPosLoyaltyAppFiles
            ' Unlike GetDataRowLike, all matching rows are kept in the returned table.
            sdaAdapter.Fill(dtData)
          End Using
        End Using
      Catch exp As Threading.ThreadAbortException
        traceObj.Exception(exp)
        Throw
      Catch exp As Exception
        traceObj.Exception(exp)
        Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data from table ""PosLoyaltyAppFiles"": " & exp.Message, exp)
      End Try

      Return dtData

    End Using
  End Function

  ''' <summary>
  ''' Gets "PosLoyaltyAppFiles" datatable containing the records matching the provided "Like" parameters and sorted as requested
  ''' </summary>
  Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String _
    , ByVal scConnection As SqlClient.SqlConnection _
    , ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosLoyaltyAppFiles
    Using traceObj As New TraceObject
      Dim dtData As clsDtPosLoyaltyAppFiles
      Try
        Dim strConditions As New List(Of String)
        Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' String values become LIKE conditions, and the caller supplies the wildcards. All other
          ' values become equality conditions.
          If TypeOf spParam.Value Is String Then
            strConditions.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
          Else
            strConditions.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
          End If
        Next
        If strConditions.Count > 0 Then strSql &= " WHERE " & Join(strConditions.ToArray, " AND ")
        ' The ORDER BY goes after the WHERE text built above. It is applied to the LIKE-filtered
        ' rows before they reach Fill.
        strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scmdCommand.CommandTimeout = 60   ' in seconds
          ' Add parameters values
          scmdCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
            dtData = New clsDtPosLoyaltyAppFiles
            ' The rows go into a new typed table, which is returned to the caller and not disposed
            ' here.
            sdaAdapter.Fill(dtData)
          End Using
        End Using
      Catch exp As Threading.ThreadAbortException
        traceObj.Exception(exp)
        Throw
      Catch exp As Exception
        traceObj.Exception(exp)
        Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data from table ""PosLoyaltyAppFiles"": " & exp.Message, exp)
      End Try

      Return dtData

    End Using
  End Function

  ''' <summary>
  ''' Gets "PosLoyaltyAppFiles" datatable given a primary key value
  ''' </summary>
  Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection _
    , ByVal guidPosLoyaltyAppFileID As Guid) As clsDtPosLoyaltyAppFiles
    Using traceObj As New TraceObject
      Dim dtData As clsDtPosLoyaltyAppFiles
      Try
        ' Same fixed key query as GetDataRow, but the result is a whole table instead of a single
        ' row.
        Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"
        Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scmdCommand.CommandTimeout = 60   ' in seconds
          scmdCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
            dtData = New clsDtPosLoyaltyAppFiles
            ' The table holds the rows with this key, or none, and is returned even when it is
            ' empty.
            sdaAdapter.Fill(dtData)
          End Using
        End Using
      Catch exp As Threading.ThreadAbortException
        traceObj.Exception(exp)
        Throw
      Catch exp As Exception
        traceObj.Exception(exp)
        Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data from table ""PosLoyaltyAppFiles"": " & exp.Message, exp)
      End Try

      Return dtData

    End Using
  End Function

  ''' <summary>
  ''' Gets "PosLoyaltyAppFiles" datatable given a primary key value and sorted as requested
  ''' </summary>
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String _
    , ByVal scConnection As SqlClient.SqlConnection _
    , ByVal guidPosLoyaltyAppFileID As Guid) As clsDtPosLoyaltyAppFiles
    Using traceObj As New TraceObject
      Dim dtData As clsDtPosLoyaltyAppFiles
      Try
        ' The WHERE comes before the ORDER BY in the text. The sort is applied only to the rows
        ' that have this key.
        Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scmdCommand.CommandTimeout = 60   ' in seconds
          ' Only the key is parameterised. The ORDER BY text is already part of the statement at
          ' this point.
          scmdCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
            dtData = New clsDtPosLoyaltyAppFiles
            sdaAdapter.Fill(dtData)
          End Using
        End Using
      Catch exp As Threading.ThreadAbortException
        traceObj.Exception(exp)
        Throw
      Catch exp As Exception
        traceObj.Exception(exp)
        Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data from table ""PosLoyaltyAppFiles"": " & exp.Message, exp)
      End Try

      Return dtData

    End Using
  End Function

  ''' <summary>
  ''' Gets "PosLoyaltyAppFiles" dataset containing all records in the table
  ''' </summary>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDsPosLoyaltyAppFiles
    Using traceObj As New TraceObject
      Dim dsData As clsDsPosLoyaltyAppFiles
      Try
        Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
        Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scmdCommand.CommandTimeout = 60   ' in seconds
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
            dsData = New clsDsPosLoyaltyAppFiles
            ' Fill with a table name puts the rows into the data set table called
            ' "PosLoyaltyAppFiles", and creates that table if the data set does not already have
            ' one by that name.
            sdaAdapter.Fill(dsData, "PosLoyaltyAppFiles")
          End Using
        End Using
      Catch exp As Threading.ThreadAbortException
        traceObj.Exception(exp)
        Throw
      Catch exp As Exception
        traceObj.Exception(exp)
        ' The message prefix names GetDataSet, and the original exception is kept as
        ' InnerException.
        Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataSet: Error retrieving data from table ""PosLoyaltyAppFiles"": " & exp.Message, exp)
      End Try

      Return dsData

    End Using
  End Function

  ''' <summary>
  ''' Gets "PosLoyaltyAppFiles" dataset containing all records in the table and sorted as requested
  ''' </summary>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String _
    , ByVal scConnection As SqlClient.SqlConnection) As clsDsPosLoyaltyAppFiles
    Using traceObj As New TraceObject
      Dim dsData As clsDsPosLoyaltyAppFiles
      Try
        ' Same fallback as the table methods: "(SELECT NULL)" stands in when no sort is given, so
        ' the statement stays valid SQL.
        Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scmdCommand.CommandTimeout = 60   ' in seconds
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
            dsData = New clsDsPosLoyaltyAppFiles
            ' Rows are added to the named table in the order the ORDER BY returns them.
            sdaAdapter.Fill(dsData, "PosLoyaltyAppFiles")
          End Using
        End Using
      Catch exp As Threading.ThreadAbortException
        traceObj.Exception(exp)
        Throw
      Catch exp As Exception
        traceObj.Exception(exp)
        Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataSet: Error retrieving data from table ""PosLoyaltyAppFiles"": " & exp.Message, exp)
      End Try

      Return dsData

    End Using
  End Function

  ''' <summary>
  ''' Gets "PosLoyaltyAppFiles" dataset containing the records matching the provided parameters
  ''' </summary>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection _
    , ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosLoyaltyAppFiles
    Using traceObj As New TraceObject
      Dim dsData As clsDsPosLoyaltyAppFiles
      Try
        Dim strConditions As New List(Of String)
        Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' Exact-match conditions only: there is no LIKE overload that returns a data set.
          strConditions.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
        Next
        ' Joined with AND. An empty parameter list leaves out the WHERE, so the whole table is
        ' returned.
        If strConditions.Count > 0 Then strSql &= " WHERE " & Join(strConditions.ToArray, " AND ")
        Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scmdCommand.CommandTimeout = 60   ' in seconds
          ' Add parameters values
          scmdCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
            dsData = New clsDsPosLoyaltyAppFiles
            ' The result goes into the data set table named "PosLoyaltyAppFiles", the same table
            ' name the other GetDataSet overloads use.
            sdaAdapter.Fill(dsData, "PosLoyaltyAppFiles")
          End Using
        End Using
      Catch exp As Threading.ThreadAbortException
        traceObj.Exception(exp)
        Throw
      Catch exp As Exception
        traceObj.Exception(exp)
        Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataSet: Error retrieving data from table ""PosLoyaltyAppFiles"": " & exp.Message, exp)
      End Try

      ' Returns the data set even when its table holds no rows.
      Return dsData

    End Using
  End Function

#End Region

End Class
