' Reads rows of the PosLoyaltyCardLogs table and returns them either as a new typed dataset or as
' the first typed data row of a result. Every method builds a SELECT of the same eight columns and
' adds a WHERE clause. That clause comes from a fixed CardLogID filter or from the caller's
' SqlParameters, where each parameter name without its '@' is used as the column name. The dataset
' and record methods open their own connection from g_strConnectionString, while the data row
' methods run on a connection the caller supplies. In every method, failures are passed to a
' TraceObject and then rethrown.
Option Explicit On
Option Strict On

Partial Public NotInheritable Class clsDbPosLoyaltyCardLogs

#Region "DATASET FUNCTIONS"

  Friend Shared Function GetDataSet(ParamArray aspParams As SqlClient.SqlParameter()) As clsDsPosLoyaltyCardLogs
    Using tto As TraceObject = New TraceObject()

      Try
        Dim strSql As String
        ' Holds one condition string per parameter, in the order the parameters were passed. They
        ' are joined into the WHERE clause once the loop ends.
        Dim lstWhere As List(Of String) = New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        'Build SQL statement
        strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], " & _
                   "[CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                 "FROM [PosLoyaltyCardLogs]"

        'Where clause
        For Each spParam In aspParams
          ' This check runs inside the Try, so its ApplicationException is caught by the general
          ' handler below. The caller receives it wrapped in a second ApplicationException, with
          ' this one as the inner exception.
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' Trim removes '@' from both ends of the name, so "@CardLogID" yields the condition
          ' "[CardLogID] = @CardLogID". Parameter names must therefore match column names exactly.
          ' A parameter whose Value is Nothing or DBNull still produces "= @name", which matches
          ' no rows when ANSI_NULLS is on.
          lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
        Next
        ' Join places " AND " only between conditions, so a single parameter produces a single
        ' condition with no connector.
        If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

        'Connect and fill dataset
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          ' The connection is opened and closed entirely within this call, so nothing stays open
          ' after the dataset is returned.
          scConnection.Open()

          Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
            ' The timeout is in seconds. A query that runs longer than 60 seconds throws a
            ' SqlException, which the general handler wraps.
            scCommand.CommandTimeout = 60
            ' The caller's parameter objects are attached to this command, and their names must
            ' match the placeholders written into the WHERE clause. ADO.NET lets a SqlParameter
            ' belong to only one parameter collection, so each call needs freshly created
            ' parameter objects.
            scCommand.Parameters.AddRange(aspParams)

            Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
              'Fill dataset
              GetDataSet = New clsDsPosLoyaltyCardLogs
              ' Fill loads the result into the DataTable named PosLoyaltyCardLogs inside the new
              ' dataset. The function's return value is the dataset assigned on the line above.
              sdaAdapter.Fill(GetDataSet, "PosLoyaltyCardLogs")
            End Using
          End Using

          ' End Using would also close the connection. On an exception this line is skipped, and
          ' only the disposal at End Using closes it.
          scConnection.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        ' The thread abort is recorded and rethrown unchanged instead of being wrapped like other
        ' errors.
        tto.Exception(ex)
        Throw

      Catch ex As Exception
        tto.Exception(ex)
        ' The original exception's message is copied into the new message, and the exception
        ' itself is kept as the inner exception.
        Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

      End Try
    End Using
  End Function

  ''' <summary>
  ''' Same filtering as GetDataSet, plus an optional ORDER BY supplied as raw SQL text. That text is
  ''' accepted only if it matches g_strOrderByListPattern.
  ''' </summary>
  Friend Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams As SqlClient.SqlParameter()) As clsDsPosLoyaltyCardLogs
    Using tto As TraceObject = New TraceObject()

      Try
        Dim strSql As String
        Dim lstWhere As List(Of String) = New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        'Build SQL statement
        strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], " & _
                   "[CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                 "FROM [PosLoyaltyCardLogs]"

        'Where clause
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
        Next
        If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

        'Order by clause
        If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid order by clause: " & strOrderBy)
        ' When strOrderBy is Nothing, the pattern check above is skipped and nothing is appended
        ' here. An empty string is still tested against the pattern first, and if it passes it
        ' also adds no ORDER BY. Any other text is appended only after it has matched the pattern.
        If Not String.IsNullOrEmpty(strOrderBy) Then strSql &= " ORDER BY " & strOrderBy

        'Connect and fill dataset
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          ' The connection, timeout, parameter attachment and Fill work the same way as in
          ' GetDataSet.
          scConnection.Open()

          Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
            scCommand.CommandTimeout = 60
            scCommand.Parameters.AddRange(aspParams)

            Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
              'Fill dataset
              GetDataSetSort = New clsDsPosLoyaltyCardLogs
              sdaAdapter.Fill(GetDataSetSort, "PosLoyaltyCardLogs")
            End Using
          End Using

          scConnection.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        tto.Exception(ex)
        Throw

      Catch ex As Exception
        tto.Exception(ex)
        Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

      End Try
    End Using
  End Function

  ''' <summary>
  ''' Like GetDataSet, but string-valued parameters are compared with LIKE instead of =. This lets
  ''' callers pass patterns such as "abc%".
  ''' </summary>
  Friend Shared Function GetDataSetLike(ParamArray aspParams As SqlClient.SqlParameter()) As clsDsPosLoyaltyCardLogs
    Using tto As TraceObject = New TraceObject()

      Try
        Dim strSql As String
        Dim lstWhere As List(Of String) = New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        'Build SQL statement
        strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], " & _
                   "[CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                 "FROM [PosLoyaltyCardLogs]"

        'Where clause
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

          'Check if the parameter value is a string, if it is use the "LIKE" in the select statement, if not, use the "="
          If TypeOf (spParam.Value) Is String Then
            ' The string value is used as the LIKE pattern as it stands, so wildcards come only
            ' from the caller. A value without wildcards matches much as equality would. For
            ' example, @SaleID = "12%" produces "[SaleID] LIKE @SaleID".
            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            ' Guids, numbers, dates, Nothing and DBNull are all non-string values, so they fall
            ' back to an exact match.
            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
          End If
        Next
        ' LIKE and = conditions can be mixed in one clause, always joined with AND.
        If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

        'Connect and fill dataset
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
            scCommand.CommandTimeout = 60
            ' The parameter values reach SQL Server only through these parameters, never through
            ' the SQL text itself.
            scCommand.Parameters.AddRange(aspParams)

            Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
              'Fill dataset
              GetDataSetLike = New clsDsPosLoyaltyCardLogs
              sdaAdapter.Fill(GetDataSetLike, "PosLoyaltyCardLogs")
            End Using
          End Using

          scConnection.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        tto.Exception(ex)
        Throw

      Catch ex As Exception
        tto.Exception(ex)
        Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

      End Try
    End Using
  End Function

  ''' <summary>
  ''' Combines the LIKE/= filtering of GetDataSetLike with the validated ORDER BY of GetDataSetSort.
  ''' </summary>
  Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ParamArray aspParams As SqlClient.SqlParameter()) As clsDsPosLoyaltyCardLogs
    Using tto As TraceObject = New TraceObject()

      Try
        Dim strSql As String
        Dim lstWhere As List(Of String) = New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        'Build SQL statement
        strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], " & _
                   "[CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                 "FROM [PosLoyaltyCardLogs]"

        'Where clause
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

          'Check if the parameter value is a string, if it is use the "LIKE" in the select statement, if not, use the "="
          If TypeOf (spParam.Value) Is String Then
            ' Only String values take the LIKE branch; the runtime type of Value decides, not the
            ' parameter's SqlDbType.
            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
          End If
        Next
        If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

        'Order by clause
        If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid order by clause: " & strOrderBy)
        ' The ORDER BY is appended after the WHERE clause has been built, which is the order SQL
        ' requires.
        If Not String.IsNullOrEmpty(strOrderBy) Then strSql &= " ORDER BY " & strOrderBy

        'Connect and fill dataset
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
            scCommand.CommandTimeout = 60
            scCommand.Parameters.AddRange(aspParams)

            Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
              'Fill dataset
              GetDataSetLikeSort = New clsDsPosLoyaltyCardLogs
              sdaAdapter.Fill(GetDataSetLikeSort, "PosLoyaltyCardLogs")
            End Using
          End Using

          scConnection.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        tto.Exception(ex)
        Throw

      Catch ex As Exception
        tto.Exception(ex)
        Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

      End Try
    End Using
  End Function

  ''' <summary>
  ''' Fetches rows by CardLogID using a fixed WHERE clause. The result is a dataset whose
  ''' PosLoyaltyCardLogs table is empty when no row has that ID.
  ''' </summary>
  Friend Shared Function GetDataSet(guidCardLogID As Guid) As clsDsPosLoyaltyCardLogs
    Using tto As TraceObject = New TraceObject()

      Try
        Dim strSql As String

        'Build SQL statement
        strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], " & _
                   "[CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                 "FROM [PosLoyaltyCardLogs] " & _
                 "WHERE [CardLogID] = @CardLogID"

        'Connect and fill dataset
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
            scCommand.CommandTimeout = 60
            ' AddWithValue infers the parameter type from the Guid value. It is therefore sent as
            ' a uniqueidentifier.
            scCommand.Parameters.AddWithValue("@CardLogID", guidCardLogID)

            Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
              'Fill dataset
              GetDataSet = New clsDsPosLoyaltyCardLogs
              ' The dataset is returned even if Fill added no rows, so callers must check the row
              ' count rather than test for Nothing.
              sdaAdapter.Fill(GetDataSet, "PosLoyaltyCardLogs")
            End Using
          End Using

          scConnection.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        tto.Exception(ex)
        Throw

      Catch ex As Exception
        tto.Exception(ex)
        Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

      End Try
    End Using
  End Function

  ''' <summary>
  ''' Same lookup as GetDataSet(Guid), with an optional ORDER BY. The ORDER BY is validated before
  ''' the SQL is built.
  ''' </summary>
  Friend Shared Function GetDataSetSort(strOrderBy As String, guidCardLogID As Guid) As clsDsPosLoyaltyCardLogs
    Using tto As TraceObject = New TraceObject()

      Try
        Dim strSql As String

        'Build SQL statement
        If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid order by clause: " & strOrderBy)
        ' The WHERE text ends with a space so that "ORDER BY" can follow it directly. When
        ' strOrderBy is Nothing or empty, the If adds "", leaving only a harmless trailing space.
        strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], " & _
                   "[CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                 "FROM [PosLoyaltyCardLogs] " & _
                 "WHERE [CardLogID] = @CardLogID " & _
                   If(String.IsNullOrEmpty(strOrderBy), "", "ORDER BY " & strOrderBy)

        'Connect and fill dataset
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
            scCommand.CommandTimeout = 60
            ' The value is bound to the @CardLogID placeholder written into the SQL string above.
            scCommand.Parameters.AddWithValue("@CardLogID", guidCardLogID)

            Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
              'Fill dataset
              GetDataSetSort = New clsDsPosLoyaltyCardLogs
              sdaAdapter.Fill(GetDataSetSort, "PosLoyaltyCardLogs")
            End Using
          End Using

          scConnection.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        tto.Exception(ex)
        Throw

      Catch ex As Exception
        tto.Exception(ex)
        Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

      End Try
    End Using
  End Function

#End Region

#Region "RECORD FUNCTIONS"

  ''' <summary>
  ''' Executes the same query as GetDataSet(Guid). The only difference is the method name in the
  ''' wrapped error message.
  ''' </summary>
  Friend Shared Function GetRecord(guidCardLogID As Guid) As clsDsPosLoyaltyCardLogs
    Using tto As TraceObject = New TraceObject()

      Try
        Dim strSql As String

        'Build SQL statement
        strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], " & _
                   "[CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                  "FROM [PosLoyaltyCardLogs] " & _
                  "WHERE [CardLogID] = @CardLogID"

        'Connect and fill dataset
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
            scCommand.CommandTimeout = 60
            ' The Guid is passed as a parameter, so no ID text is ever placed into the SQL.
            scCommand.Parameters.AddWithValue("@CardLogID", guidCardLogID)

            Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
              'Fill dataset
              GetRecord = New clsDsPosLoyaltyCardLogs
              sdaAdapter.Fill(GetRecord, "PosLoyaltyCardLogs")
            End Using
          End Using

          scConnection.Close()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        tto.Exception(ex)
        Throw

      Catch ex As Exception
        tto.Exception(ex)
        Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetRecord: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

      End Try
    End Using
  End Function

  ''' <summary>
  ''' Builds the same equality WHERE clause as GetDataSet(ParamArray). The returned dataset can hold
  ''' several rows when the filter is not unique.
  ''' </summary>
  Friend Shared Function GetRecord(ParamArray aspParams As SqlClient.SqlParameter()) As clsDsPosLoyaltyCardLogs
    Using tto As TraceObject = New TraceObject()

      Try
        Dim strSql As String
        Dim lstWhere As List(Of String) = New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        'Build SQL statement
        strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], " & _
                   "[CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                 "FROM [PosLoyaltyCardLogs]"

        'Where clause
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' Each parameter name with its '@' stripped must be a column of PosLoyaltyCardLogs.
          ' Otherwise the server rejects the query, and the error arrives wrapped in an
          ' ApplicationException.
          lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
        Next
        If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

        'Connect and fill dataset
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
            scCommand.CommandTimeout = 60
            scCommand.Parameters.AddRange(aspParams)

            Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
              'Fill dataset
              GetRecord = New clsDsPosLoyaltyCardLogs
              sdaAdapter.Fill(GetRecord, "PosLoyaltyCardLogs")
            End Using
          End Using

          scConnection.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        tto.Exception(ex)
        Throw

      Catch ex As Exception
        tto.Exception(ex)
        Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetRecord: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

      End Try
    End Using
  End Function

  ''' <summary>
  ''' Record version of GetDataSetLike: string-valued parameters use LIKE, and all other values use
  ''' =.
  ''' </summary>
  Friend Shared Function GetRecordLike(ParamArray aspParams As SqlClient.SqlParameter()) As clsDsPosLoyaltyCardLogs
    Using tto As TraceObject = New TraceObject()

      Try
        Dim strSql As String
        Dim lstWhere As List(Of String) = New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        'Build SQL statement
        strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], " & _
                   "[CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                 "FROM [PosLoyaltyCardLogs]"

        'Where clause
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

          'Check if the parameter value is a string, if it is use the "LIKE" in the select statement, if not, use the "="
          If TypeOf (spParam.Value) Is String Then
            ' A pattern with wildcards can match many rows, and all of them are loaded into the
            ' dataset.
            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
          End If
        Next
        If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

        'Connect and fill dataset
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
            scCommand.CommandTimeout = 60
            scCommand.Parameters.AddRange(aspParams)

            Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
              'Fill dataset
              GetRecordLike = New clsDsPosLoyaltyCardLogs
              sdaAdapter.Fill(GetRecordLike, "PosLoyaltyCardLogs")
            End Using
          End Using

          scConnection.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        tto.Exception(ex)
        Throw

      Catch ex As Exception
        tto.Exception(ex)
        Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetRecord: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

      End Try
    End Using
  End Function

#End Region

#Region "DATAROW FUNCTIONS"

  ''' <summary>
  ''' Returns the first row of the whole table, or Nothing if the table is empty. No ORDER BY is
  ''' used, so which row comes first depends on the server.
  ''' </summary>
  Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection) As clsDrPosLoyaltyCardLogs
    Using tto As TraceObject = New TraceObject()

      ' The result starts as Nothing so the function has an assigned value on every path through
      ' the Try.
      GetDataRow = Nothing
      Try
        Dim strSql As String

        'Build SQL statement
        strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], " & _
                   "[CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                 "FROM [PosLoyaltyCardLogs]"

        'Fill datatable
        Using cmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
          ' The caller's connection is used as it stands. DataAdapter.Fill opens a closed
          ' connection and closes it again, and leaves an already open connection open.
          cmdCommand.CommandTimeout = 60

          Using adpAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
            Using dtDataTable As New clsDtPosLoyaltyCardLogs()
              ' Rows are loaded into a typed DataTable directly, not into a dataset, because only
              ' one row is needed from it.
              adpAdapter.Fill(dtDataTable)

              'Return datarow from datatable
              If dtDataTable.Rows.Count = 0 Then
                GetDataRow = Nothing
              Else
                ' The row is cast to the typed row class and still belongs to the DataTable
                ' created here. Any rows after the first are discarded.
                GetDataRow = CType(dtDataTable.Rows(0), clsDrPosLoyaltyCardLogs)
              End If
            End Using
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        tto.Exception(ex)
        Throw

      Catch ex As Exception
        tto.Exception(ex)
        Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataRow: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

      End Try
    End Using
  End Function

  ''' <summary>
  ''' Applies the same equality WHERE clause as GetDataSet(ParamArray) on the caller's connection
  ''' and returns only the first matching row. It returns Nothing when no row matches.
  ''' </summary>
  Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection, ParamArray aspParams As SqlClient.SqlParameter()) As clsDrPosLoyaltyCardLogs
    Using tto As TraceObject = New TraceObject()

      GetDataRow = Nothing
      Try
        Dim strSql As String
        Dim lstWhere As List(Of String) = New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        'Build SQL statement
        strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], " & _
                   "[CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                 "FROM [PosLoyaltyCardLogs]"

        'Where clause
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
        Next
        If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

        'Fill datatable
        Using cmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
          cmdCommand.CommandTimeout = 60
          ' The parameters are attached to this command, so the same SqlParameter objects cannot
          ' be reused in another command.
          cmdCommand.Parameters.AddRange(aspParams)

          Using adpAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
            Using dtDataTable As New clsDtPosLoyaltyCardLogs()
              adpAdapter.Fill(dtDataTable)

              'Return datarow from datatable
              If dtDataTable.Rows.Count = 0 Then
                GetDataRow = Nothing
              Else
                ' When several rows match, the first one returned by the server is chosen, because
                ' no ORDER BY is applied.
                GetDataRow = CType(dtDataTable.Rows(0), clsDrPosLoyaltyCardLogs)
              End If
            End Using
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        tto.Exception(ex)
        Throw

      Catch ex As Exception
        tto.Exception(ex)
        Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataRow: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

      End Try
    End Using
  End Function

  ''' <summary>
  ''' Works like GetDataRow with parameters, except that string values are compared with LIKE. The
  ''' first matching row is returned, or Nothing.
  ''' </summary>
  Friend Shared Function GetDataRowLike(scConnection As SqlClient.SqlConnection, ParamArray aspParams As SqlClient.SqlParameter()) As clsDrPosLoyaltyCardLogs
    Using tto As TraceObject = New TraceObject()

      GetDataRowLike = Nothing
      Try
        Dim strSql As String
        Dim lstWhere As List(Of String) = New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        'Build SQL statement
        strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], " & _
                   "[CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                 "FROM [PosLoyaltyCardLogs]"

        'Where clause
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

          'Check if the parameter value is a string, if it is use the "LIKE" in the select statement, if not, use the "="
          If TypeOf (spParam.Value) Is String Then
            ' For example, @CardID given as a Guid produces "[CardID] = @CardID", while a string
            ' "%x%" produces a LIKE comparison.
            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
          End If
        Next
        If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

        'Fill datatable
        Using cmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
          cmdCommand.CommandTimeout = 60
          cmdCommand.Parameters.AddRange(aspParams)

          Using adpAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
            Using dtDataTable As New clsDtPosLoyaltyCardLogs()
              adpAdapter.Fill(dtDataTable)

              'Return datarow from datatable
              If dtDataTable.Rows.Count = 0 Then
                GetDataRowLike = Nothing
              Else
                ' Only the first row is returned even when a pattern matches many rows.
                GetDataRowLike = CType(dtDataTable.Rows(0), clsDrPosLoyaltyCardLogs)
              End If
            End Using
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        tto.Exception(ex)
        Throw

      Catch ex As Exception
        tto.Exception(ex)
        Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataRow: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

      End Try
    End Using
  End Function

#End Region

End Class
