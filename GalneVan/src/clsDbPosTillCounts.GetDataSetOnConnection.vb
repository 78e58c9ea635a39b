Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosTillCounts
#Region "Select and Retrieve"

  ''' <summary>
  ''' Retrieves data from the database using "WHERE [field] LIKE" statements. If the value of an aspParams parameter
  '''  is a string then we use LIKE, otherwise we use "=", so matching is exact for non-strings.
  ''' </summary>
  ''' <param name="scConnection">SqlConnection object, must already be open</param>
  ''' <param name="aspParams">Array of SqlParameters containing the filters for the WHERE statement that will be built, 
  '''   e.g. "SELECT... FROM table WHERE [col1] LIKE @col1 AND [col2] = @col2". The (string) parameters themsleves 
  '''  may contain surrounding wildcards like "%Blogs%".</param>
  ''' <returns>Typed dataTable containing tells Data from the DB</returns>
  Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection,
                                          ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCounts
    ' The trace object wraps the Try. It is disposed after the catches have recorded any
    ' exception, on both the success path and the failure path.
    Using objPerf = New TraceObject
      Try
        ' If they supplied parameters, we'll need to create the text for the WHERE statement that will hold the 
        '  parameters and concatenate it to sSql.
        Dim arrWhereClauses As New List(Of String)
        Dim strSql = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
        For Each oParameter In aspParams
          ' The column name is taken from the parameter name, so every name must start with '@'
          ' to match the "@name" placeholder in the SQL. A name without it stops the whole call
          ' before any SQL runs.
          If Not oParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParameter.ParameterName)
          ' Only a String value gets LIKE. A Nothing or DBNull value takes the "=" branch. With
          ' SQL Server's default ANSI_NULLS setting, "= NULL" matches no rows, so it cannot be
          ' used to find NULL columns.
          If TypeOf oParameter.Value Is String Then
            ' Trim("@") removes '@' from both ends, so "@Count" becomes "[Count]". The remaining
            ' name goes into the SQL text as a column, so it must exactly match a column of
            ' PosTillCounts, or the query fails when it runs.
            arrWhereClauses.Add("[" & oParameter.ParameterName.Trim("@") & "] LIKE " & oParameter.ParameterName)
          Else
            arrWhereClauses.Add("[" & oParameter.ParameterName.Trim("@") & "] = " & oParameter.ParameterName)
          End If
        Next
        ' Filters are joined with AND, so a row must satisfy every parameter. With no parameters
        ' there is no WHERE clause and the whole table is returned.
        If arrWhereClauses.Count > 0 Then strSql &= " WHERE " & Join(arrWhereClauses.ToArray, " AND ")

        Using scCmd = New SqlCommand(strSql, scConnection)
          ' 60 seconds replaces the 30-second ADO.NET default. A filter with a leading '%'
          ' cannot use an index and may scan the whole table.
          scCmd.CommandTimeout = 60
          ' AddRange attaches the caller's own SqlParameter objects to this command. ADO.NET
          ' will not add a parameter that already belongs to another command's collection, so
          ' the same objects cannot be passed into a second call.
          scCmd.Parameters.AddRange(aspParams)
          Using saDad = New SqlDataAdapter(scCmd)
            Dim dt = New clsDtPosTillCounts
            ' Fill on the typed table loads whatever rows match. An empty result gives an empty
            ' table, not Nothing.
            saDad.Fill(dt)
            Return dt
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        ' This catch must stay ahead of the general Exception catch. Otherwise a thread abort
        ' would be wrapped in an ApplicationException. Here it is only traced and rethrown with
        ' Throw, which keeps the original exception and stack trace.
        objPerf.Exception(ex)
        Throw
      Catch ex As Exception
        objPerf.Exception(ex)
        ' The original exception is kept as InnerException, so the SqlException number and
        ' details are still there for callers that need them.
        Throw New ApplicationException("clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Retrieves data from the database using "WHERE [field] LIKE" statements. If the value of an aspParams parameter
  '''  is a string then we use LIKE, otherwise we use "=", so matching is exact for non-strings.
  '''  The results are sorted by the values in strOrderBy.
  ''' </summary>
  ''' <param name="strOrderBy">String to be used as the ORDER BY statement, e.g. to sort in descending order by id, 
  '''  followed by date, you would pass "[id] DESC, [date]"</param>
  ''' <param name="scConnection">SqlConnection object, must already be open</param>
  ''' <param name="aspParams">Array of SqlParameters containing the filters for the WHERE statement that will be built,
  '''   e.g. "SELECT... FROM table WHERE [col1] LIKE @col1 AND [col2] = @col2". The (string) parameters themsleves 
  '''  may contain surrounding wildcards like "%Blogs%".</param>
  ''' <returns>Typed dataTable containing tells Data from the DB, in sorted order</returns>
  Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection,
                                          ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCounts
    Using objPerf = New TraceObject
      Try
        ' The check runs before strOrderBy is added to the SQL text, because that text is not
        ' parameterised. This throw happens inside the Try, so the caller gets it wrapped by the
        ' general catch below, with the "Error retrieving data" prefix.
        If Not IsSafeOrderByClause(strOrderBy) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        ' If they supplied parameters, we'll need to create the text for the WHERE statement that will hold the 
        '  parameters and concatenate it to sSql.
        Dim arrWhereClauses As New List(Of String)
        Dim strSql = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
        For Each oParameter In aspParams
          If Not oParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParameter.ParameterName)
          If TypeOf oParameter.Value Is String Then
            arrWhereClauses.Add("[" & oParameter.ParameterName.Trim("@") & "] LIKE " & oParameter.ParameterName)
          Else
            arrWhereClauses.Add("[" & oParameter.ParameterName.Trim("@") & "] = " & oParameter.ParameterName)
          End If
        Next
        If arrWhereClauses.Count > 0 Then strSql &= " WHERE " & Join(arrWhereClauses.ToArray, " AND ")
        ' ORDER BY must be the last clause, so it is appended after the optional WHERE. An empty
        ' filter list still gives valid SQL: "... FROM [PosTillCounts] ORDER BY ...".
        strSql &= " ORDER BY " & strOrderBy

        Using scCmd = New SqlCommand(strSql, scConnection)
          scCmd.CommandTimeout = 60
          scCmd.Parameters.AddRange(aspParams)
          Using saDad = New SqlDataAdapter(scCmd)
            Dim dt = New clsDtPosTillCounts
            saDad.Fill(dt)
            Return dt
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        objPerf.Exception(ex)
        Throw
      Catch ex As Exception
        objPerf.Exception(ex)
        Throw New ApplicationException("clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Retrieves data from the database
  ''' </summary>
  ''' <param name="scConnection">SqlConnection object, must already be open</param>
  ''' <param name="intTillCountID">Type Int32. </param>
  ''' <returns>Typed dataTable containing tells Data from the DB</returns>
  Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
                                     ByVal intTillCountID As Int32) As clsDtPosTillCounts
    Using objPerf = New TraceObject
      Try
        ' This matches by record id only. The result has one row when the id exists and is empty
        ' when it does not.
        Dim strSql = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts] WHERE [TillCountID] = @TillCountID"
        Using scCmd = New SqlCommand(strSql, scConnection)
          scCmd.CommandTimeout = 60
          ' AddWithValue with an Int32 sends the value as an int parameter. It matches the
          ' [TillCountID] column without any conversion in the SQL text.
          scCmd.Parameters.AddWithValue("@TillCountID", intTillCountID)
          Using saDad = New SqlDataAdapter(scCmd)
            Dim dt = New clsDtPosTillCounts
            saDad.Fill(dt)
            Return dt
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        objPerf.Exception(ex)
        Throw
      Catch ex As Exception
        objPerf.Exception(ex)
        Throw New ApplicationException("clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Retrieves data from the database
  ''' </summary>
  ''' <param name="strOrderBy">String to be used as the ORDER BY statement, e.g. to sort in descending order by id, 
  '''  followed by date, you would pass "[id] DESC, [date]"</param>
  ''' <param name="scConnection">SqlConnection object, must already be open</param>
  ''' <param name="intTillCountID">Type Int32. </param>
  ''' <returns>Typed dataTable containing tells Data from the DB, in sorted order</returns>
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
                                          ByVal intTillCountID As Int32) As clsDtPosTillCounts
    Using objPerf = New TraceObject
      Try
        If Not IsSafeOrderByClause(strOrderBy) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        ' The id stays parameterised. Only the already checked ORDER BY text is concatenated.
        Dim strSql = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts] WHERE [TillCountID] = @TillCountID ORDER BY " & strOrderBy
        Using scCmd = New SqlCommand(strSql, scConnection)
          scCmd.CommandTimeout = 60
          scCmd.Parameters.AddWithValue("@TillCountID", intTillCountID)
          Using saDad = New SqlDataAdapter(scCmd)
            Dim dt = New clsDtPosTillCounts
            saDad.Fill(dt)
            Return dt
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        objPerf.Exception(ex)
        Throw
      Catch ex As Exception
        objPerf.Exception(ex)
        Throw New ApplicationException("clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Retrieves all data from the table.
  ''' </summary>
  ''' <param name="scConnection">SqlConnection object, must already be open</param>
  ''' <returns>clsDsPosTillCounts object containing single table "PosTillCounts"</returns>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPosTillCounts
    Using objPerf = New TraceObject
      Try
        Dim strSql = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
        Using scCmd = New SqlCommand(strSql, scConnection)
          scCmd.CommandTimeout = 60
          Using saDad = New SqlDataAdapter(scCmd)
            Dim ds = New clsDsPosTillCounts
            ' The source table name "PosTillCounts" maps the result onto the typed table of that
            ' name in clsDsPosTillCounts. If the name did not match, Fill would add a separate
            ' untyped table, and the typed table would stay empty.
            saDad.Fill(ds, "PosTillCounts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        objPerf.Exception(ex)
        Throw
      Catch ex As Exception
        objPerf.Exception(ex)
        Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Retrieves all data from the table.
  ''' </summary>
  ''' <param name="strOrderBy">String to be used as the ORDER BY statement, e.g. to sort in descending order by id, 
  '''  followed by date, you would pass "[id] DESC, [date]"</param>
  ''' <param name="scConnection">SqlConnection object, must already be open</param>
  ''' <returns>clsDsPosTillCounts object containing single table "PosTillCounts"</returns>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsPosTillCounts
    Using objPerf = New TraceObject
      Try
        If Not IsSafeOrderByClause(strOrderBy) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        ' With no WHERE clause, the whole table is read and sorted on the server. The sort
        ' columns are limited to what IsSafeOrderByClause accepts.
        Dim strSql = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts] ORDER BY " & strOrderBy
        Using scCmd = New SqlCommand(strSql, scConnection)
          scCmd.CommandTimeout = 60
          Using saDad = New SqlDataAdapter(scCmd)
            Dim ds = New clsDsPosTillCounts
            saDad.Fill(ds, "PosTillCounts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        objPerf.Exception(ex)
        Throw
      Catch ex As Exception
        objPerf.Exception(ex)
        Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Retrieves data from the database into a strongly-typed dataset. Each aspParams parameter is matched exactly
  '''  against the column of the same name (without the leading '@').
  ''' </summary>
  ''' <param name="scConnection">SqlConnection object, must already be open</param>
  ''' <param name="aspParams">Array of SqlParameters containing the filters for the WHERE statement that will be built,
  '''   e.g. "SELECT... FROM table WHERE [col1] = @col1 AND [col2] = @col2".</param>
  ''' <returns>Returns a filled clsDsPosTillCounts object</returns>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTillCounts
    Using objPerf = New TraceObject
      Try
        ' If they supplied parameters, we'll need to create the text for the WHERE statement that will hold the 
        '  parameters and concatenate it to sSql.
        Dim arrWhereClauses As New List(Of String)
        Dim strSql = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
        For Each oParameter In aspParams
          If Not oParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParameter.ParameterName)
          ' Unlike the Like methods, every parameter is compared with "=", strings included. A
          ' value such as "J%" is matched literally and finds only rows holding exactly "J%".
          arrWhereClauses.Add("[" & oParameter.ParameterName.Trim("@") & "] = " & oParameter.ParameterName)
        Next
        If arrWhereClauses.Count > 0 Then strSql &= " WHERE " & Join(arrWhereClauses.ToArray, " AND ")

        Using scCmd = New SqlCommand(strSql, scConnection)
          scCmd.CommandTimeout = 60
          scCmd.Parameters.AddRange(aspParams)
          Using saDad = New SqlDataAdapter(scCmd)
            Dim ds = New clsDsPosTillCounts
            saDad.Fill(ds, "PosTillCounts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        objPerf.Exception(ex)
        Throw
      Catch ex As Exception
        objPerf.Exception(ex)
        Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Retrieves data from the database into a strongly-typed dataset, in sorted order. Each aspParams parameter is 
  '''  matched exactly against the column of the same name (without the leading '@').
  ''' </summary>
  ''' <param name="strOrderBy">String to be used as the ORDER BY statement, e.g. to sort in descending order by id, 
  '''  followed by date, you would pass "[id] DESC, [date]"</param>
  ''' <param name="scConnection">SqlConnection object, must already be open</param>
  ''' <param name="aspParams">Array of SqlParameters containing the filters for the WHERE statement that will be built,
  '''   e.g. "SELECT... FROM table WHERE [col1] = @col1 AND [col2] = @col2".</param>
  ''' <returns>Returns a filled clsDsPosTillCounts object, in sorted order</returns>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTillCounts
    Using objPerf = New TraceObject
      Try
        ' This is checked before any parameter names are read. An invalid sort fails the call
        ' even when the filters are valid.
        If Not IsSafeOrderByClause(strOrderBy) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        ' If they supplied parameters, we'll need to create the text for the WHERE statement that will hold the 
        '  parameters and concatenate it to sSql.
        Dim arrWhereClauses As New List(Of String)
        Dim strSql = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
        For Each oParameter In aspParams
          If Not oParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParameter.ParameterName)
          ' This is exact matching, as in the unsorted GetDataSet. String values are not treated
          ' as LIKE patterns here.
          arrWhereClauses.Add("[" & oParameter.ParameterName.Trim("@") & "] = " & oParameter.ParameterName)
        Next
        If arrWhereClauses.Count > 0 Then strSql &= " WHERE " & Join(arrWhereClauses.ToArray, " AND ")
        strSql &= " ORDER BY " & strOrderBy

        Using scCmd = New SqlCommand(strSql, scConnection)
          scCmd.CommandTimeout = 60
          scCmd.Parameters.AddRange(aspParams)
          Using saDad = New SqlDataAdapter(scCmd)
            Dim ds = New clsDsPosTillCounts
            saDad.Fill(ds, "PosTillCounts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        objPerf.Exception(ex)
        Throw
      Catch ex As Exception
        objPerf.Exception(ex)
        Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Retrieves rows from the PosTillCounts table in the database. By sending in the "search 
  '''  parameters", you can limit out the records returned. String parameters are matched with "LIKE", all 
  '''  others with "=". If you wish to force the match to be exact set the value of the search parameter to an 
  '''  exact match (e.g. to find all customers with a name starting with "J", you would set a parameter like 
  '''  "[name] LIKE @name" where the value of @name is "J%", whereas to find all customers with the name "Jim", 
  '''  set the value of "@name" exactly like "Jim").
  ''' </summary>
  ''' <param name="scConnection">SqlConnection object, must already be open</param>
  ''' <param name="aspParams">Array of SqlParameters containing the filters for the WHERE statement that will be built,
  '''   e.g. "SELECT... FROM table WHERE [col1] LIKE @col1 AND [col2] = @col2". The (string) parameters themsleves 
  '''  may contain surrounding wildcards like "%Blogs%".</param>
  ''' <returns>Returns a filled clsDsPosTillCounts object</returns>
  Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTillCounts
    Using objPerf = New TraceObject
      Try
        ' If they supplied parameters, we'll need to create the text for the WHERE statement that will hold the 
        '  parameters and concatenate it to sSql.
        Dim arrWhereClauses As New List(Of String)
        Dim strSql = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
        For Each oParameter In aspParams
          If Not oParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParameter.ParameterName)
          If TypeOf oParameter.Value Is String Then
            ' Same rule as GetDataTableLike: only String values use LIKE. Any other value type,
            ' including Nothing, is compared with "=".
            arrWhereClauses.Add("[" & oParameter.ParameterName.Trim("@") & "] LIKE " & oParameter.ParameterName)
          Else
            arrWhereClauses.Add("[" & oParameter.ParameterName.Trim("@") & "] = " & oParameter.ParameterName)
          End If
        Next
        If arrWhereClauses.Count > 0 Then strSql &= " WHERE " & Join(arrWhereClauses.ToArray, " AND ")

        Using scCmd = New SqlCommand(strSql, scConnection)
          scCmd.CommandTimeout = 60
          scCmd.Parameters.AddRange(aspParams)
          Using saDad = New SqlDataAdapter(scCmd)
            Dim ds = New clsDsPosTillCounts
            saDad.Fill(ds, "PosTillCounts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        objPerf.Exception(ex)
        Throw
      Catch ex As Exception
        objPerf.Exception(ex)
        Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Retrieves rows from the PosTillCounts table in the database. By sending in the "search 
  '''  parameters", you can limit out the records returned. String parameters are matched with "LIKE", all 
  '''  others with "=". If you wish to force the match to be exact set the value of the search parameter to an 
  '''  exact match (e.g. to find all customers with a name starting with "J", you would set a parameter like 
  '''  "[name] LIKE @name" where the value of @name is "J%", whereas to find all customers with the name "Jim", 
  '''  set the value of "@name" exactly like "Jim").
  ''' </summary>
  ''' <param name="strOrderBy">String to be used as the ORDER BY statement, e.g. to sort in descending order by id, 
  '''  followed by date, you would pass "[id] DESC, [date]"</param>
  ''' <param name="scConnection">SqlConnection object, must already be open</param>
  ''' <param name="aspParams">Array of SqlParameters containing the filters for the WHERE statement that will be built,
  '''   e.g. "SELECT... FROM table WHERE [col1] LIKE @col1 AND [col2] = @col2". The (string) parameters themsleves 
  '''  may contain surrounding wildcards like "%Blogs%".</param>
  ''' <returns>Returns a filled clsDsPosTillCounts object, in sorted order</returns>
  Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTillCounts
    Using objPerf = New TraceObject
      Try
        ' The sort text is checked first, since it is concatenated into the statement while the
        ' filter values stay parameterised.
        If Not IsSafeOrderByClause(strOrderBy) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        ' If they supplied parameters, we'll need to create the text for the WHERE statement that will hold the 
        '  parameters and concatenate it to sSql.
        Dim arrWhereClauses As New List(Of String)
        Dim strSql = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
        For Each oParameter In aspParams
          If Not oParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParameter.ParameterName)
          If TypeOf oParameter.Value Is String Then
            arrWhereClauses.Add("[" & oParameter.ParameterName.Trim("@") & "] LIKE " & oParameter.ParameterName)
          Else
            arrWhereClauses.Add("[" & oParameter.ParameterName.Trim("@") & "] = " & oParameter.ParameterName)
          End If
        Next
        If arrWhereClauses.Count > 0 Then strSql &= " WHERE " & Join(arrWhereClauses.ToArray, " AND ")
        ' This is appended after the WHERE clause. The pattern check has already limited
        ' strOrderBy to column names with ASC or DESC.
        strSql &= " ORDER BY " & strOrderBy

        Using scCmd = New SqlCommand(strSql, scConnection)
          scCmd.CommandTimeout = 60
          scCmd.Parameters.AddRange(aspParams)
          Using saDad = New SqlDataAdapter(scCmd)
            Dim ds = New clsDsPosTillCounts
            saDad.Fill(ds, "PosTillCounts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        objPerf.Exception(ex)
        Throw
      Catch ex As Exception
        objPerf.Exception(ex)
        Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Retrieves data from the database into a strongly-typed dataset.
  ''' </summary>
  ''' <param name="scConnection">SqlConnection object, must already be open</param>
  ''' <param name="intTillCountID">Type Int32. </param>
  ''' <returns>Returns a filled clsDsPosTillCounts object</returns>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
                                    ByVal intTillCountID As Int32) As clsDsPosTillCounts
    Using objPerf = New TraceObject
      Try
        ' Build SQL statement
        Dim strSql = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts] WHERE [TillCountID] = @TillCountID"

        Using scCmd = New SqlCommand(strSql, scConnection)
          scCmd.CommandTimeout = 60
          ' The same id query as GetDataTable, but the result is loaded into the typed dataset's
          ' "PosTillCounts" table, not a standalone table.
          scCmd.Parameters.AddWithValue("@TillCountID", intTillCountID)
          Using saDad = New SqlDataAdapter(scCmd)
            Dim ds = New clsDsPosTillCounts
            saDad.Fill(ds, "PosTillCounts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        objPerf.Exception(ex)
        Throw
      Catch ex As Exception
        objPerf.Exception(ex)
        Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Retrieves data from the database into a strongly-typed dataset.
  ''' </summary>
  ''' <param name="strOrderBy">String to be used as the ORDER BY statement, e.g. to sort in descending order by id, 
  '''  followed by date, you would pass "[id] DESC, [date]"</param>
  ''' <param name="scConnection">SqlConnection object, must already be open</param>
  ''' <param name="intTillCountID">Type Int32. </param>
  ''' <returns>Returns a filled clsDsPosTillCounts object, in sorted order</returns>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
                                        ByVal intTillCountID As Int32) As clsDsPosTillCounts
    Using objPerf = New TraceObject
      Try
        ' This runs before the SQL string is built, so an invalid sort never reaches the server.
        If Not IsSafeOrderByClause(strOrderBy) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        ' Build SQL statement
        Dim strSql = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts] WHERE [TillCountID] = @TillCountID ORDER BY " & strOrderBy

        Using scCmd = New SqlCommand(strSql, scConnection)
          scCmd.CommandTimeout = 60
          scCmd.Parameters.AddWithValue("@TillCountID", intTillCountID)
          Using saDad = New SqlDataAdapter(scCmd)
            Dim ds = New clsDsPosTillCounts
            saDad.Fill(ds, "PosTillCounts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        objPerf.Exception(ex)
        Throw
      Catch ex As Exception
        objPerf.Exception(ex)
        Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Retrieves a record from the PosTillCounts table in the database.
  ''' </summary>
  ''' <param name="scConnection">SqlConnection object, must already be open</param>
  ''' <param name="intTillCountID">Type Int32. </param>
  ''' <returns>Type clsDsPosTillCounts object with a single row</returns>
  Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
                                        ByVal intTillCountID As Int32) As clsDsPosTillCounts
    Using objPerf = New TraceObject
      Try
        ' Build SQL statement
        Dim strSql = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts] WHERE [TillCountID] = @TillCountID"

        Using scCmd = New SqlCommand(strSql, scConnection)
          scCmd.CommandTimeout = 60
          ' No row is returned when the id does not exist. Callers must check the row count of
          ' the "PosTillCounts" table before reading the first row.
          scCmd.Parameters.AddWithValue("@TillCountID", intTillCountID)
          Using saDad = New SqlDataAdapter(scCmd)
            Dim ds = New clsDsPosTillCounts
            saDad.Fill(ds, "PosTillCounts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        objPerf.Exception(ex)
        Throw
      Catch ex As Exception
        objPerf.Exception(ex)
        Throw New ApplicationException("clsDbPosTillCounts.GetRecord: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Retrieves rows from the PosTillCounts table in the database. By sending in the "search 
  '''  parameters", you can limit out the records returned. Each parameter is matched exactly against 
  '''  the column of the same name (without the leading '@').
  ''' </summary>
  ''' <param name="scConnection">SqlConnection object, must already be open</param>
  ''' <param name="aspParams">Array of SqlParameters containing the filters for the WHERE statement that will be built.</param>
  ''' <returns>Returns a filled clsDsPosTillCounts object</returns>
  Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
                                        ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTillCounts
    Using objPerf = New TraceObject
      Try
        ' If they supplied parameters, we'll need to create the text for the WHERE statement that will hold the 
        '  parameters and concatenate it to sSql.
        Dim arrWhereClauses As New List(Of String)
        Dim strSql = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
        For Each oParameter In aspParams
          If Not oParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParameter.ParameterName)
          ' Every filter uses "=". Several parameters can return more than one row, so the
          ' dataset may hold zero or many rows, not just one.
          arrWhereClauses.Add("[" & oParameter.ParameterName.Trim("@") & "] = " & oParameter.ParameterName)
        Next
        ' With no parameters, this returns every row in the table, not a single record.
        If arrWhereClauses.Count > 0 Then strSql &= " WHERE " & Join(arrWhereClauses.ToArray, " AND ")

        Using scCmd = New SqlCommand(strSql, scConnection)
          scCmd.CommandTimeout = 60
          ' The caller's parameter objects become owned by this command's collection. Build new
          ' SqlParameter objects for each call.
          scCmd.Parameters.AddRange(aspParams)
          Using saDad = New SqlDataAdapter(scCmd)
            Dim ds = New clsDsPosTillCounts
            saDad.Fill(ds, "PosTillCounts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        objPerf.Exception(ex)
        Throw
      Catch ex As Exception
        objPerf.Exception(ex)
        Throw New ApplicationException("clsDbPosTillCounts.GetRecord: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Checks that an ORDER BY string only holds column names, each optionally followed by ASC or DESC.
  ''' </summary>
  Private Shared Function IsSafeOrderByClause(ByVal strOrderBy As String) As Boolean
    ' A null, empty or blank ORDER BY is rejected rather than skipped. Every sort method
    ' therefore throws when no sort is given, instead of returning unsorted rows.
    If String.IsNullOrWhiteSpace(strOrderBy) Then Return False
    ' Each comma-separated item is checked on its own. A trailing or doubled comma leaves an
    ' empty item, which fails the pattern below, so "[id]," is rejected.
    For Each strItem In strOrderBy.Split(","c)
      ' Each item must be an optional single qualifier and dot, then one name of letters, digits
      ' or underscores, then an optional ASC or DESC. For example, "[id] DESC" and "t.[date]
      ' asc" pass, but "[first name]", "LEN([id])" and "[id] DESC NULLS" fail. Brackets are
      ' optional on each side.
      If Not Regex.IsMatch(strItem, "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?\s*$", RegexOptions.IgnoreCase) Then Return False
    Next
    Return True
  End Function

#End Region

End Class
