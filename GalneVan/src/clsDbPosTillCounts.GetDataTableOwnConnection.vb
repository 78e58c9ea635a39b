Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Threading
Partial Public NotInheritable Class clsDbPosTillCounts

  ''' <summary>
  ''' Fill EberDataTable with all records in table [PosTillCounts]
  ''' </summary>
  ''' <returns>PosTillCounts data table.</returns>
  ''' <remarks>If records are changed and updated through the table adapter, you can
  ''' call this function and refill the dataset without calling Requery() method on the updated forms.</remarks>
  Friend Shared Function GetDataTable() As clsDtPosTillCounts
    Using objTrace As New TraceObject
      Try
        Dim strSQL As String =
          "SELECT" &
          " [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]" &
          " FROM [PosTillCounts]"

        Using sqlConn As New SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlConn)
            ' This allows 60 seconds per query instead of the SqlCommand default of 30.
            sqlCmd.CommandTimeout = 60
            Using sqlAdapter As New SqlDataAdapter(sqlCmd)
              ' A new table is built on every call, so earlier results are never merged in.
              ' Callers rebind to the returned object.
              GetDataTable = New clsDtPosTillCounts
              sqlAdapter.Fill(GetDataTable)
            End Using
          End Using
          sqlConn.Close()
        End Using
      Catch eThread As ThreadAbortException
        ' The abort keeps its own type instead of being wrapped like other errors below, after
        ' being logged.
        objTrace.Exception(eThread)
        Throw
      Catch ex As Exception
        ' Every other failure, including an invalid sort expression or parameter name, reaches the
        ' caller as an ApplicationException, with the original as InnerException.
        objTrace.Exception(ex)
        Throw New ApplicationException(
          "clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Fill table [PosTillCounts] data table, sorted.
  ''' </summary>
  ''' <param name="strOrderBy">Order By sort expression, e.g. "ColumnName ASC, ColumnName DESC"</param>
  ''' <returns>[PosTillCounts] data table.</returns>
  ''' <remarks>If records are changed and updated through the data table, you can
  ''' call this function and refill the dataset without calling Requery() method on the updated forms.</remarks>
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosTillCounts
    Using objTrace As New TraceObject
      Try
        ' Only the sort expression is built into the SQL text, and only after SafeOrderBy has
        ' accepted it. An invalid expression throws before any connection is opened.
        Dim strSQL As String =
          "SELECT" &
          " [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]" &
          " FROM [PosTillCounts] ORDER BY " & SafeOrderBy(strOrderBy)

        Using sqlConn As New SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlConn)
            sqlCmd.CommandTimeout = 60
            Using sqlAdapter As New SqlDataAdapter(sqlCmd)
              GetDataTableSort = New clsDtPosTillCounts
              sqlAdapter.Fill(GetDataTableSort)
            End Using
          End Using
          sqlConn.Close()
        End Using
      Catch eThread As ThreadAbortException
        objTrace.Exception(eThread)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException(
          "clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Fill [PosTillCounts] data table.
  ''' </summary>
  ''' <param name="aspParams">Data parameters. E.g., New SqlParameter("@PosTillCountsID", intPosTillCountsID)</param>
  ''' <returns>Table [PosTillCounts] data table.</returns>
  ''' <remarks>If records are changed and updated through the data table, you can
  ''' call this function and refill the dataset without calling Requery() method on the updated forms.</remarks>
  Friend Shared Function GetDataTable(
    ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCounts
    Using objTrace As New TraceObject
      Try
        Dim strSQL As String
        Dim lstrWheres As New Generic.List(Of String)
        Dim par As SqlParameter
        strSQL =
          "SELECT" &
          " [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]" &
          " FROM [PosTillCounts]"
        ' Each parameter name must equal a column name with "@" in front, because the column is
        ' derived from it. An empty ParamArray adds no WHERE clause and returns every row.
        For Each par In aspParams
          ' This check runs before SafeColumnName so a missing "@" gets its own message. A Nothing
          ' element fails here with a NullReferenceException, which the general Catch wraps.
          If Not par.ParameterName.StartsWith("@") Then Throw _
            New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
          ' The value never enters the SQL text. Only the validated name does, and the value is
          ' sent as a parameter.
          lstrWheres.Add("[" & SafeColumnName(par.ParameterName) & "] = " & par.ParameterName)
        Next
        If lstrWheres.Count > 0 Then
          ' All conditions are joined with AND, in the order the parameters were passed. For
          ' example "@fldSalesShiftID" and "@DenominationID" give "WHERE [fldSalesShiftID] =
          ' @fldSalesShiftID AND [DenominationID] = @DenominationID".
          strSQL &= " WHERE " & Join(lstrWheres.ToArray(), " AND ")
        End If

        Using sqlConn As New SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlConn)
            sqlCmd.CommandTimeout = 60
            ' The parameters are added under the same names used in the WHERE text. Renaming one
            ' after building the SQL would leave a placeholder without a value.
            sqlCmd.Parameters.AddRange(aspParams)
            Using sqlAdapter As New SqlDataAdapter(sqlCmd)
              GetDataTable = New clsDtPosTillCounts
              sqlAdapter.Fill(GetDataTable)
            End Using
          End Using
          sqlConn.Close()
        End Using
      Catch eThread As ThreadAbortException
        objTrace.Exception(eThread)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException(
          "clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Fill [PosTillCounts] data table.
  ''' </summary>
  ''' <param name="strOrderBy">Order By sort expression, e.g. "ColumnName ASC, ColumnName DESC"</param>
  ''' <param name="aspParams">Data parameters. E.g., New SqlParameter("@PosTillCountsID", intPosTillCountsID)</param>
  ''' <returns>[PosTillCounts] data table.</returns>
  ''' <remarks>If records are changed and updated through the data table, you can
  ''' call this function and refill the dataset without calling Requery() method on the updated forms.</remarks>
  Friend Shared Function GetDataTableSort(
    ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCounts
    Using objTrace As New TraceObject
      Try
        Dim strSQL As String
        Dim lstrWheres As New Generic.List(Of String)
        Dim par As SqlParameter
        strSQL =
          "SELECT" &
          " [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]" &
          " FROM [PosTillCounts]"
        For Each par In aspParams
          If Not par.ParameterName.StartsWith("@") Then Throw _
            New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
          lstrWheres.Add("[" & SafeColumnName(par.ParameterName) & "] = " & par.ParameterName)
        Next
        If lstrWheres.Count > 0 Then
          strSQL &= " WHERE " & Join(lstrWheres.ToArray(), " AND ")
        End If
        ' ORDER BY must follow the WHERE clause, so it is appended only after the filters.
        strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)

        Using sqlConn As New SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlConn)
            sqlCmd.CommandTimeout = 60
            sqlCmd.Parameters.AddRange(aspParams)
            Using sqlAdapter As New SqlDataAdapter(sqlCmd)
              GetDataTableSort = New clsDtPosTillCounts
              sqlAdapter.Fill(GetDataTableSort)
            End Using
          End Using
          sqlConn.Close()
        End Using
      Catch eThread As ThreadAbortException
        objTrace.Exception(eThread)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException(
          "clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Fill [PosTillCounts] data table.
  ''' </summary>
  ''' <param name="aspParams">Data parameters. E.g., New SqlParameter("@PosTillCountsID", intPosTillCountsID)</param>
  ''' <returns>Table [PosTillCounts] data table, rowfilter using LIKE % comparison.</returns>
  ''' <remarks>If records are changed and updated through the data table, you can
  ''' call this function and refill the dataset without calling Requery() method on the updated forms.</remarks>
  Friend Shared Function GetDataTableLike(
    ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCounts
    Using objTrace As New TraceObject
      Try
        Dim strSQL As String
        Dim lstrWheres As New Generic.List(Of String)
        Dim par As SqlParameter
        strSQL =
          "SELECT" &
          " [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]" &
          " FROM [PosTillCounts]"
        For Each par In aspParams
          If Not par.ParameterName.StartsWith("@") Then Throw _
            New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
          ' Only String values are compared with LIKE. The wildcards have to be in the value
          ' itself, for example "%abc%", because no "%" is added here. A string without wildcards
          ' matches like equality.
          If TypeOf (par.Value) Is String Then
            lstrWheres.Add("[" & SafeColumnName(par.ParameterName) & "] LIKE " & par.ParameterName)
          Else
            ' Numbers, dates and DBNull use "=". With DBNull, "= @name" is not true for NULL
            ' columns when ANSI_NULLS is on, so no rows match.
            lstrWheres.Add("[" & SafeColumnName(par.ParameterName) & "] = " & par.ParameterName)
          End If
        Next
        If lstrWheres.Count > 0 Then
          strSQL &= " WHERE " & Join(lstrWheres.ToArray(), " AND ")
        End If

        Using sqlConn As New SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlConn)
            sqlCmd.CommandTimeout = 60
            sqlCmd.Parameters.AddRange(aspParams)
            Using sqlAdapter As New SqlDataAdapter(sqlCmd)
              GetDataTableLike = New clsDtPosTillCounts
              sqlAdapter.Fill(GetDataTableLike)
            End Using
          End Using
          sqlConn.Close()
        End Using
      Catch eThread As ThreadAbortException
        objTrace.Exception(eThread)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException(
          "clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Fill [PosTillCounts] data table.
  ''' </summary>
  ''' <param name="strOrderBy">Order By sort expression, e.g. "ColumnName ASC, ColumnName DESC"</param>
  ''' <param name="aspParams">Data parameters. E.g., New SqlParameter("@PosTillCountsID", intPosTillCountsID)</param>
  ''' <returns>[PosTillCounts] data table, rowfilter using LIKE % comparison.</returns>
  ''' <remarks>If records are changed and updated through the data table, you can
  ''' call this function and refill the dataset without calling Requery() method on the updated forms.</remarks>
  Friend Shared Function GetDataTableLikeSort(
    ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCounts
    Using objTrace As New TraceObject
      Try
        Dim strSQL As String
        Dim lstrWheres As New Generic.List(Of String)
        Dim par As SqlParameter
        strSQL =
          "SELECT" &
          " [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]" &
          " FROM [PosTillCounts]"
        ' This is the same LIKE/equality split as in GetDataTableLike, with the sort applied after
        ' the filters.
        For Each par In aspParams
          If Not par.ParameterName.StartsWith("@") Then Throw _
            New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
          If TypeOf (par.Value) Is String Then
            lstrWheres.Add("[" & SafeColumnName(par.ParameterName) & "] LIKE " & par.ParameterName)
          Else
            lstrWheres.Add("[" & SafeColumnName(par.ParameterName) & "] = " & par.ParameterName)
          End If
        Next
        If lstrWheres.Count > 0 Then
          strSQL &= " WHERE " & Join(lstrWheres.ToArray(), " AND ")
        End If
        strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)

        Using sqlConn As New SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlConn)
            sqlCmd.CommandTimeout = 60
            sqlCmd.Parameters.AddRange(aspParams)
            Using sqlAdapter As New SqlDataAdapter(sqlCmd)
              GetDataTableLikeSort = New clsDtPosTillCounts
              sqlAdapter.Fill(GetDataTableLikeSort)
            End Using
          End Using
          sqlConn.Close()
        End Using
      Catch eThread As ThreadAbortException
        objTrace.Exception(eThread)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException(
          "clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Fill [PosTillCounts] data table.
  ''' </summary>
  ''' <param name="intTillCountID">Table [PosTillCounts] primary key.</param>
  ''' <returns>Table [PosTillCounts] data table.</returns>
  ''' <remarks>If records are changed and updated through the data table, you can
  ''' call this function and refill the dataset without calling Requery() method on the updated forms.</remarks>
  Friend Shared Function GetDataTable(
    ByVal intTillCountID As Integer) As clsDtPosTillCounts
    Using objTrace As New TraceObject
      Try
        ' The key filter is fixed text with one parameter. An unknown key returns an empty table
        ' rather than throwing.
        Dim strSQL As String =
          "SELECT" &
          " [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]" &
          " FROM [PosTillCounts]" &
          " WHERE [TillCountID] = @TillCountID"

        Using sqlConn As New SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlConn)
            sqlCmd.CommandTimeout = 60
            ' AddWithValue infers an int parameter from the Integer argument.
            sqlCmd.Parameters.AddWithValue("@TillCountID", intTillCountID)
            Using sqlAdapter As New SqlDataAdapter(sqlCmd)
              GetDataTable = New clsDtPosTillCounts
              sqlAdapter.Fill(GetDataTable)
            End Using
          End Using
          sqlConn.Close()
        End Using
      Catch eThread As ThreadAbortException
        objTrace.Exception(eThread)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException(
          "clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Fill [PosTillCounts] data table.
  ''' </summary>
  ''' <param name="strOrderBy">Order By sort expression, e.g. "ColumnName ASC, ColumnName DESC"</param>
  ''' <param name="intTillCountID">Table [PosTillCounts] primary key.</param>
  ''' <returns>[PosTillCounts] data table.</returns>
  ''' <remarks>If records are changed and updated through the data table, you can
  ''' call this function and refill the dataset without calling Requery() method on the updated forms.</remarks>
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String,
    ByVal intTillCountID As Integer) As clsDtPosTillCounts
    Using objTrace As New TraceObject
      Try
        ' At most one row is expected per key, yet the sort expression is still validated, and an
        ' invalid one throws.
        Dim strSQL As String =
          "SELECT" &
          " [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]" &
          " FROM [PosTillCounts]" &
          " WHERE [TillCountID] = @TillCountID" &
          " ORDER BY " & SafeOrderBy(strOrderBy)

        Using sqlConn As New SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlConn)
            sqlCmd.CommandTimeout = 60
            sqlCmd.Parameters.AddWithValue("@TillCountID", intTillCountID)
            Using sqlAdapter As New SqlDataAdapter(sqlCmd)
              GetDataTableSort = New clsDtPosTillCounts
              sqlAdapter.Fill(GetDataTableSort)
            End Using
          End Using
          sqlConn.Close()
        End Using
      Catch eThread As ThreadAbortException
        objTrace.Exception(eThread)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException(
          "clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Fill [PosTillCounts] data set.
  ''' </summary>
  ''' <returns>[PosTillCounts] data set, filled.</returns>
  ''' <remarks>If records are changed and updated through the data set, you can
  ''' call this function and refill the dataset without calling Requery() method on the updated forms.</remarks>
  Friend Shared Function GetDataSet() As clsDsPosTillCounts
    ' This returns the typed data set instead of the typed table. The query is the same as in
    ' GetDataTable.
    Using objTrace As New TraceObject
      Try
        Dim strSQL As String =
            "SELECT" &
            " [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]" &
            " FROM [PosTillCounts]"

        Using sqlConn As New SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlConn)
            sqlCmd.CommandTimeout = 60
            Using sqlAdapter As New SqlDataAdapter(sqlCmd)
              GetDataSet = New clsDsPosTillCounts
              ' The table name makes Fill load the rows into the data set's "PosTillCounts" table.
              ' Without it, Fill would put them in a table named "Table".
              sqlAdapter.Fill(GetDataSet, "PosTillCounts")
            End Using
          End Using
          sqlConn.Close()
        End Using
      Catch eThread As ThreadAbortException
        objTrace.Exception(eThread)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException(
          "clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Fill [PosTillCounts] data set, sorted.
  ''' </summary>
  ''' <param name="strOrderBy">Order By sort expression, e.g. "ColumnName ASC, ColumnName DESC"</param>
  ''' <returns>[PosTillCounts] data set, filled.</returns>
  ''' <remarks>If records are changed and updated through the data set, you can
  ''' call this function and refill the dataset without calling Requery() method on the updated forms.</remarks>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPosTillCounts
    Using objTrace As New TraceObject
      Try
        ' The sort expression is checked by SafeOrderBy before the text is sent. Nothing or an
        ' empty string throws.
        Dim strSQL As String =
            "SELECT" &
            " [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]" &
            " FROM [PosTillCounts] ORDER BY " & SafeOrderBy(strOrderBy)

        Using sqlConn As New SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlConn)
            sqlCmd.CommandTimeout = 60
            Using sqlAdapter As New SqlDataAdapter(sqlCmd)
              GetDataSetSort = New clsDsPosTillCounts
              sqlAdapter.Fill(GetDataSetSort, "PosTillCounts")
            End Using
          End Using
          sqlConn.Close()
        End Using
      Catch eThread As ThreadAbortException
        objTrace.Exception(eThread)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException(
          "clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Fill [PosTillCounts] data set, filtered, no sort specified.
  ''' </summary>
  ''' <param name="aspParams">Data parameters. E.g., New SqlParameter("@PosTillCountsID", intPosTillCountsID)</param>
  ''' <returns>[PosTillCounts] data set, filled.</returns>
  ''' <remarks>If records are changed and updated through the data set, you can
  ''' call this function and refill the dataset without calling Requery() method on the updated forms.</remarks>
  Friend Shared Function GetDataSet(
    ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTillCounts
    Using objTrace As New TraceObject
      Try
        Dim strSQL As String
        Dim lstrWheres As New Generic.List(Of String)
        Dim par As SqlParameter
        strSQL =
            "SELECT" &
            " [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]" &
            " FROM [PosTillCounts]"
        ' This builds the same exact-match WHERE clause as the table overloads. The parameter
        ' names double as column names.
        For Each par In aspParams
          If Not par.ParameterName.StartsWith("@") Then Throw _
            New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
          lstrWheres.Add("[" & SafeColumnName(par.ParameterName) & "] = " & par.ParameterName)
        Next
        If lstrWheres.Count > 0 Then
          strSQL &= " WHERE " & Join(lstrWheres.ToArray(), " AND ")
        End If

        Using sqlConn As New SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlConn)
            sqlCmd.CommandTimeout = 60
            sqlCmd.Parameters.AddRange(aspParams)
            Using sqlAdapter As New SqlDataAdapter(sqlCmd)
              GetDataSet = New clsDsPosTillCounts
              sqlAdapter.Fill(GetDataSet, "PosTillCounts")
            End Using
          End Using
          sqlConn.Close()
        End Using
      Catch eThread As ThreadAbortException
        objTrace.Exception(eThread)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException(
          "clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Fill [PosTillCounts] data set, filtered and sorted.
  ''' </summary>
  ''' <param name="strOrderBy">Order By sort expression, e.g. "ColumnName ASC, ColumnName DESC"</param>
  ''' <param name="aspParams">Data parameters. E.g., New SqlParameter("@PosTillCountsID", intPosTillCountsID)</param>
  ''' <returns>[PosTillCounts] data set, filled.</returns>
  ''' <remarks>If records are changed and updated through the data set, you can
  ''' call this function and refill the dataset without calling Requery() method on the updated forms.</remarks>
  Friend Shared Function GetDataSetSort(
    ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTillCounts
    Using objTrace As New TraceObject
      Try
        Dim strSQL As String
        Dim lstrWheres As New Generic.List(Of String)
        Dim par As SqlParameter
        strSQL =
            "SELECT" &
            " [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]" &
            " FROM [PosTillCounts]"
        For Each par In aspParams
          If Not par.ParameterName.StartsWith("@") Then Throw _
            New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
          lstrWheres.Add("[" & SafeColumnName(par.ParameterName) & "] = " & par.ParameterName)
        Next
        If lstrWheres.Count > 0 Then
          strSQL &= " WHERE " & Join(lstrWheres.ToArray(), " AND ")
        End If
        ' Filters come first, then the validated ORDER BY.
        strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)

        Using sqlConn As New SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlConn)
            sqlCmd.CommandTimeout = 60
            sqlCmd.Parameters.AddRange(aspParams)
            Using sqlAdapter As New SqlDataAdapter(sqlCmd)
              GetDataSetSort = New clsDsPosTillCounts
              sqlAdapter.Fill(GetDataSetSort, "PosTillCounts")
            End Using
          End Using
          sqlConn.Close()
        End Using
      Catch eThread As ThreadAbortException
        objTrace.Exception(eThread)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException(
          "clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Fill [PosTillCounts] filtered data set, no sort specified, filter str comparison like "%abc%".
  ''' </summary>
  ''' <param name="aspParams">Data parameters. E.g., New SqlParameter("@PosTillCountsID", intPosTillCountsID)</param>
  ''' <returns>[PosTillCounts] data set, filled, filtered using LIKE % comparison.</returns>
  ''' <remarks>If records are changed and updated through the data set, you can
  ''' call this function and refill the dataset without calling Requery() method on the updated forms.</remarks>
  Friend Shared Function GetDataSetLike(
    ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTillCounts
    Using objTrace As New TraceObject
      Try
        Dim strSQL As String
        Dim lstrWheres As New Generic.List(Of String)
        Dim par As SqlParameter
        strSQL =
            "SELECT" &
            " [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]" &
            " FROM [PosTillCounts]"
        For Each par In aspParams
          If Not par.ParameterName.StartsWith("@") Then Throw _
            New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
          ' String values use LIKE with caller-supplied wildcards. All other values use "=", as in
          ' GetDataTableLike.
          If TypeOf (par.Value) Is String Then
            lstrWheres.Add("[" & SafeColumnName(par.ParameterName) & "] LIKE " & par.ParameterName)
          Else
            lstrWheres.Add("[" & SafeColumnName(par.ParameterName) & "] = " & par.ParameterName)
          End If
        Next
        If lstrWheres.Count > 0 Then
          strSQL &= " WHERE " & Join(lstrWheres.ToArray(), " AND ")
        End If

        Using sqlConn As New SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlConn)
            sqlCmd.CommandTimeout = 60
            sqlCmd.Parameters.AddRange(aspParams)
            Using sqlAdapter As New SqlDataAdapter(sqlCmd)
              GetDataSetLike = New clsDsPosTillCounts
              ' This fills the named "PosTillCounts" table of a new data set, so the rows never
              ' join an older data set.
              sqlAdapter.Fill(GetDataSetLike, "PosTillCounts")
            End Using
          End Using
          sqlConn.Close()
        End Using
      Catch eThread As ThreadAbortException
        objTrace.Exception(eThread)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException(
          "clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Accepts only a sort expression made of the table's columns, each optionally followed by ASC or DESC.
  ''' </summary>
  Private Shared Function SafeOrderBy(ByVal strOrderBy As String) As String
    ' This list must match the SELECT column list below. A column added to the query but not
    ' listed here cannot be sorted on.
    Const strColumn As String = "\[?(TillCountID|fldSalesShiftID|DenominationID|Count|Value|TotalValue)\]?(\s+(ASC|DESC))?"
    ' The whole expression must be a comma-separated list of the six column names, each optionally
    ' in brackets and optionally followed by ASC or DESC, matched without regard to case. For
    ' example "TotalValue DESC, [Count]" passes, while an empty string, an unknown column or
    ' anything with a semicolon or function call throws. Nothing also throws, so every Sort
    ' overload needs a real sort expression.
    If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*" & strColumn & "(\s*,\s*" & strColumn & ")*\s*$", RegexOptions.IgnoreCase) Then
      Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
    End If
    ' The accepted text is returned unchanged, so its spacing and letter case go into the SQL
    ' exactly as given.
    Return strOrderBy
  End Function

  ''' <summary>
  ''' Returns the column name of a parameter, accepting only plain identifiers.
  ''' </summary>
  Private Shared Function SafeColumnName(ByVal strParameterName As String) As String
    ' The parameter name becomes a bracketed column name in the SQL text, so only "@" plus a
    ' letter or underscore, followed by letters, digits or underscores, is accepted. The name is
    ' not checked against the table's columns. An unknown column passes here and fails on the
    ' server.
    If Not Regex.IsMatch(strParameterName, "^@[A-Za-z_][A-Za-z0-9_]*$") Then
      Throw New ApplicationException("Invalid parameter name. Parameter: " & strParameterName)
    End If
    ' The regex allows "@" only at the start, so this only removes the leading "@". For example
    ' "@fldSalesShiftID" becomes "fldSalesShiftID".
    Return strParameterName.Trim("@"c)
  End Function

End Class
