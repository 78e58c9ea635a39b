Partial Public NotInheritable Class clsDbDISCOUNTREASON

  'Data Access Methods (SELECT)
  '----------------------------

#Region " GetRecord() Method "

  ''' <summary>
  ''' Returns a complete dataset representing the requested table data via a primary key lookup.
  ''' </summary>
  ''' <param name="lngfldDiscountResonID">fldDiscountResonID of the associated table column.</param>
  ''' <returns>clsDsDISCOUNTREASON</returns>
  ''' <remarks>This method is used to select a single record from the database table.</remarks>
  Friend Shared Function GetRecord(ByVal lngfldDiscountResonID As Long) As clsDsDISCOUNTREASON

    ' This overload opens and closes its own connection from g_strConnectionString, unlike the
    ' overloads that take a connection. The key is passed as a Long, so AddWithValue sends it as
    ' bigint. An ID with no matching row returns a dataset with no rows, not Nothing.
    Using objTrace As New TraceObject

      Try

        'Create SQL command
        Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DISCOUNTREASON] WHERE [fldDiscountResonID] = @fldDiscountResonID"

        'Connection
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

          'Open connection
          scConnection.Open()

          'Create command
          Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

            'Set Command timeout
            scCommand.CommandTimeout = 5

            'Add command parameters
            scCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

            'Create data adapter
            Using saDatabase As New SqlClient.SqlDataAdapter(scCommand)

              'Create and fill dataset
              GetRecord = New clsDsDISCOUNTREASON
              ' Fill puts the rows into the dataset table with this name and creates that table if
              ' the dataset has none by that name. The command runs under the 5-second timeout set
              ' above instead of the 30-second default, so a slower query fails with a
              ' SqlException.
              saDatabase.Fill(GetRecord, "DISCOUNTREASON")

            End Using
          End Using

          'Close connection
          scConnection.Close()

        End Using

      Catch ex As System.Threading.ThreadAbortException

        ' A thread abort is rethrown unchanged instead of being wrapped, so callers still see
        ' ThreadAbortException. The runtime would raise it again at the end of this Catch in any
        ' case.
        objTrace.Exception(ex)
        Throw

      Catch ex As Exception

        objTrace.Exception(ex)
        ' Every other failure is wrapped in ApplicationException: a failed connection, a timeout,
        ' bad SQL or a malformed parameter name. The message repeats the original text, and the
        ' original exception is kept as InnerException.
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetRecord: Error retrieving data from table ""DISCOUNTREASON"": " & ex.Message, ex)

      End Try

    End Using

  End Function

  ''' <summary>
  ''' Returns a complete dataset representing the requested table data.
  ''' </summary>
  ''' <returns>clsDsDISCOUNTREASON</returns>
  ''' <remarks>You may pass in as many parameters as necessary to perform a concatenated (Column = @Column AND...) SQL SELECT statement.  Pass in parameters in the order in which they appear in the Data Access Method.</remarks>
  Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDISCOUNTREASON

    ' This overload opens its own connection, like the key lookup above. Parameters must carry an
    ' "@" name that matches a column of DISCOUNTREASON.
    Using objTrace As New TraceObject

      Try

        'Create SQL command and WhereClauses collection
        Dim strSql As String
        Dim spParam As SqlClient.SqlParameter

        Dim strWhereClauses As New List(Of String)

        'Construct SQL
        strSql = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DISCOUNTREASON]"

        'Construct WHERE clauses and populate WhereClauses collection
        For Each spParam In aspParams

          ' The name check runs before any connection opens, so a name without the leading "@"
          ' fails with no round trip to SQL Server. The check sits inside the Try, so the caller
          ' receives it wrapped in the ApplicationException below, with the method name in front.
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' The parameter name doubles as the column name. For example, "@fldDiscountResonActive"
          ' becomes "[fldDiscountResonActive] = @fldDiscountResonActive". Conditions are joined
          ' with " AND ", so a row must satisfy all of them. With no parameters, no WHERE is added
          ' and every row comes back. A column can appear only once per call, because its clause
          ' and its parameter share one name.
          strWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

        Next

        'Set WHERE clauses in SQL command
        If strWhereClauses.Count > 0 Then strSql += " WHERE " & Join(strWhereClauses.ToArray, " AND ")

        'Connection
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

          'Open connection
          scConnection.Open()

          'Create command
          Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

            'Set Command timeout
            scCommand.CommandTimeout = 5

            'Add command parameters
            scCommand.Parameters.AddRange(aspParams)

            'Create data adapter
            Using saDatabase As New SqlClient.SqlDataAdapter(scCommand)

              'Create and fill dataset
              GetRecord = New clsDsDISCOUNTREASON
              ' Parameter values are sent separately from the SQL text, so only the names shape
              ' the query. A name that is not a column makes SQL Server reject the statement.
              saDatabase.Fill(GetRecord, "DISCOUNTREASON")

            End Using
          End Using

          'Close connection
          scConnection.Close()

        End Using

      Catch ex As System.Threading.ThreadAbortException

        objTrace.Exception(ex)
        Throw

      Catch ex As Exception

        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetRecord: Error retrieving data from table ""DISCOUNTREASON"": " & ex.Message, ex)

      End Try

    End Using

  End Function

  ''' <summary>
  ''' Returns a complete dataset representing the requested table data.
  ''' </summary>
  ''' <returns>clsDsDISCOUNTREASON</returns>
  ''' <remarks>You may pass in as many parameters as necessary to perform a concatenated (Column LIKE @Column AND...) SQL SELECT statement.  Pass in parameters in the order in which they appear in the Data Access Method.</remarks>
  Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDISCOUNTREASON

    ' This behaves like the equality overload above, except that String values are matched with
    ' LIKE.
    Using objTrace As New TraceObject

      Try

        'Create SQL command And WhereClauses collection
        Dim strSql As String
        Dim spParam As SqlClient.SqlParameter

        Dim strWhereClauses As New List(Of String)

        'Construct SQL
        strSql = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DISCOUNTREASON]"

        'Construct WHERE clauses And populate WhereClauses collection
        For Each spParam In aspParams

          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' Only String values are matched with LIKE. Every other type, DBNull included, is
          ' matched with "=". The caller supplies any wildcards, as in "%card%". Characters such
          ' as "%", "_" and "[" inside the value act as wildcards, not literals. A DBNull value
          ' compares as unknown under SQL Server's default ANSI_NULLS setting, so that condition
          ' matches no row.
          If TypeOf spParam.Value Is String Then
            strWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            strWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
          End If

        Next

        'Set WHERE clauses in SQL command
        If strWhereClauses.Count > 0 Then strSql += " WHERE " & Join(strWhereClauses.ToArray, " AND ")

        'Connection
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

          'Open connection
          scConnection.Open()

          'Create command
          Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

            'Set Command timeout
            scCommand.CommandTimeout = 5

            'Add command parameters
            scCommand.Parameters.AddRange(aspParams)

            'Create data adapter
            Using saDatabase As New SqlClient.SqlDataAdapter(scCommand)

              'Create And fill dataset
              GetRecordLike = New clsDsDISCOUNTREASON
              saDatabase.Fill(GetRecordLike, "DISCOUNTREASON")

            End Using
          End Using

          'Close connection
          scConnection.Close()

        End Using

      Catch ex As System.Threading.ThreadAbortException

        objTrace.Exception(ex)
        Throw

      Catch ex As Exception

        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetRecord: Error retrieving data from table ""DISCOUNTREASON"": " & ex.Message, ex)

      End Try

    End Using

  End Function

#End Region

#Region " GetDataRow() Method "

  ''' <summary>
  ''' Returns a data row representing the first table row read, or nothing if the table is empty.
  ''' </summary>
  ''' <returns>clsDbDISCOUNTREASON.clsDrDISCOUNTREASON</returns>
  ''' <remarks>This method reads the table given an open connection and returns its first row.</remarks>
  Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection) As clsDbDISCOUNTREASON.clsDrDISCOUNTREASON

    Using objTrace As New TraceObject

      ' The result is set before the Try, so an empty result returns Nothing. Only the first row
      ' is kept. Without ORDER BY, SQL Server decides which row comes first.
      GetDataRow = Nothing

      Try
        'Create SQL command
        Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DISCOUNTREASON]"

        'Create command
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

          'Set Command timeout
          scCommand.CommandTimeout = 5

          'Create data adapter
          Using saDatabase As New SqlClient.SqlDataAdapter(scCommand)

            'Create and fill datatable
            Using dtDatabase As New clsDbDISCOUNTREASON.clsDtDISCOUNTREASON
              ' The connection belongs to the caller, and this method neither closes nor disposes
              ' it. If the connection is closed, Fill opens it for this call and closes it again
              ' afterwards. An open connection is left open.
              saDatabase.Fill(dtDatabase)

              'Populate datarow
              If dtDatabase.Rows.Count > 0 Then
                GetDataRow = CType(dtDatabase.Rows(0), clsDbDISCOUNTREASON.clsDrDISCOUNTREASON)
              End If

            End Using
          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException

        objTrace.Exception(ex)
        Throw

      Catch ex As Exception

        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataRow: Error retrieving data from table ""DISCOUNTREASON"": " & ex.Message, ex)

      End Try

    End Using

  End Function

  ''' <summary>
  ''' Returns a data row representing the first matching table row, or nothing if none is found.
  ''' </summary>
  ''' <returns>clsDbDISCOUNTREASON.clsDrDISCOUNTREASON</returns>
  ''' <remarks>You may pass in as many parameters as necessary to perform a concatenated (Column = @Column AND...) SQL SELECT statement given an open connection.</remarks>
  Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbDISCOUNTREASON.clsDrDISCOUNTREASON

    Using objTrace As New TraceObject

      ' An empty result returns Nothing, as in the overload above. The same first-row rule
      ' applies.
      GetDataRow = Nothing

      Try

        'Create SQL command and WhereClauses collection
        Dim strSql As String
        Dim spParam As SqlClient.SqlParameter
        Dim strWhereClauses As New List(Of String)

        'Construct SQL
        strSql = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DISCOUNTREASON]"

        'Construct WHERE clauses and populate WhereClauses collection
        For Each spParam In aspParams

          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' The name-to-column rule and the single-use-per-column rule are the same as in
          ' GetRecord.
          strWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

        Next

        'Set WHERE clauses in SQL command
        If strWhereClauses.Count > 0 Then strSql += " WHERE " & Join(strWhereClauses.ToArray, " AND ")

        'Create command
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

          'Set Command timeout
          scCommand.CommandTimeout = 5

          'Add command parameters
          scCommand.Parameters.AddRange(aspParams)

          'Create data adapter
          Using saDatabase As New SqlClient.SqlDataAdapter(scCommand)

            'Create and fill datatable
            Using dtDatabase As New clsDbDISCOUNTREASON.clsDtDISCOUNTREASON
              ' Every matching row is read, but only the first one is returned.
              saDatabase.Fill(dtDatabase)

              'Populate datarow
              If dtDatabase.Rows.Count > 0 Then
                GetDataRow = CType(dtDatabase.Rows(0), clsDbDISCOUNTREASON.clsDrDISCOUNTREASON)
              End If

            End Using
          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException

        objTrace.Exception(ex)
        Throw

      Catch ex As Exception

        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataRow: Error retrieving data from table ""DISCOUNTREASON"": " & ex.Message, ex)

      End Try

    End Using

  End Function

  ''' <summary>
  ''' Returns a data row representing the first matching table row, or nothing if none is found.
  ''' </summary>
  ''' <returns>clsDbDISCOUNTREASON.clsDrDISCOUNTREASON</returns>
  ''' <remarks>You may pass in as many parameters as necessary to perform a concatenated (Column LIKE @Column AND...) SQL SELECT statement given an open connection.</remarks>
  Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbDISCOUNTREASON.clsDrDISCOUNTREASON

    Using objTrace As New TraceObject

      ' An empty result returns Nothing. Only the first matching row is returned.
      GetDataRowLike = Nothing

      Try

        'Create SQL command and WhereClauses collection
        Dim strSql As String
        Dim spParam As SqlClient.SqlParameter
        Dim strWhereClauses As New List(Of String)

        'Construct SQL
        strSql = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DISCOUNTREASON]"

        'Construct WHERE clauses and populate WhereClauses collection
        For Each spParam In aspParams

          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' The LIKE rule is the same as in GetRecordLike: only String values use LIKE, wildcards
          ' come from the caller, and a DBNull value matches no row.
          If TypeOf spParam.Value Is String Then
            strWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            strWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
          End If

        Next

        'Set WHERE clauses in SQL command
        If strWhereClauses.Count > 0 Then strSql += " WHERE " & Join(strWhereClauses.ToArray, " AND ")

        'Create command
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

          'Set Command timeout
          scCommand.CommandTimeout = 5

          'Add command parameters
          scCommand.Parameters.AddRange(aspParams)

          'Create data adapter
          Using saDatabase As New SqlClient.SqlDataAdapter(scCommand)

            'Create and fill datatable
            Using dtDatabase As New clsDbDISCOUNTREASON.clsDtDISCOUNTREASON
              saDatabase.Fill(dtDatabase)

              'Populate datarow
              If dtDatabase.Rows.Count > 0 Then
                GetDataRowLike = CType(dtDatabase.Rows(0), clsDbDISCOUNTREASON.clsDrDISCOUNTREASON)
              End If

            End Using
          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException

        objTrace.Exception(ex)
        Throw

      Catch ex As Exception

        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataRow: Error retrieving data from table ""DISCOUNTREASON"": " & ex.Message, ex)

      End Try

    End Using

  End Function

  ''' <summary>
  ''' Returns a data row representing a single table row or nothing if not found.
  ''' </summary>
  ''' <returns>clsDbDISCOUNTREASON.clsDrDISCOUNTREASON</returns>
  ''' <remarks>This method is used to select a single row from the database table given an open connection and a primary key lookup.</remarks>
  Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
                                        ByVal lngfldDiscountResonID As Long) As clsDbDISCOUNTREASON.clsDrDISCOUNTREASON

    Using objTrace As New TraceObject

      ' An ID with no row returns Nothing. The key is sent as bigint because it is passed as a
      ' Long.
      GetDataRow = Nothing

      Try

        'Create SQL command
        Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DISCOUNTREASON] WHERE [fldDiscountResonID] = @fldDiscountResonID"

        'Create command
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

          'Set Command timeout
          scCommand.CommandTimeout = 5

          'Add command parameters
          scCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

          'Create data adapter
          Using saDatabase As New SqlClient.SqlDataAdapter(scCommand)

            'Create and fill datatable
            Using dtDatabase As New clsDbDISCOUNTREASON.clsDtDISCOUNTREASON
              ' The caller owns the connection. A closed one is opened by Fill only for this call
              ' and closed again afterwards.
              saDatabase.Fill(dtDatabase)

              'Populate datarow
              If dtDatabase.Rows.Count > 0 Then
                GetDataRow = CType(dtDatabase.Rows(0), clsDbDISCOUNTREASON.clsDrDISCOUNTREASON)
              End If

            End Using
          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException

        objTrace.Exception(ex)
        Throw

      Catch ex As Exception

        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataRow: Error retrieving data from table ""DISCOUNTREASON"": " & ex.Message, ex)

      End Try

    End Using

  End Function

#End Region

#Region " GetDataTable() Method "

  ''' <summary>
  ''' Returns a datatable containing all table data.
  ''' </summary>
  ''' <returns>clsDbDISCOUNTREASON.clsDtDISCOUNTREASON</returns>
  ''' <remarks>This method is typically used to export the complete database table to a datatable.</remarks>
  Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As clsDbDISCOUNTREASON.clsDtDISCOUNTREASON

    ' An empty DISCOUNTREASON gives a table with no rows. A failure throws rather than returning
    ' Nothing.
    Using objTrace As New TraceObject

      Try

        'Create SQL command
        Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DISCOUNTREASON]"

        'Create command
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

          'Set Command timeout
          scCommand.CommandTimeout = 5

          'Create data adapter
          Using saDatabase As New SqlClient.SqlDataAdapter(scCommand)

            'Create and fill datatable
            GetDataTable = New clsDbDISCOUNTREASON.clsDtDISCOUNTREASON
            ' Rows come back in whatever order SQL Server chooses. Use GetDataTableSort when the
            ' order matters.
            saDatabase.Fill(GetDataTable)

          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException

        objTrace.Exception(ex)
        Throw

      Catch ex As Exception

        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & ex.Message, ex)

      End Try

    End Using

  End Function

  ''' <summary>
  ''' Returns a datatable containing all table data.
  ''' </summary>
  ''' <returns>clsDbDISCOUNTREASON.clsDtDISCOUNTREASON</returns>
  ''' <remarks>This method is typically used to export the complete database table to a datatable.</remarks>
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                  ByVal scConnection As SqlClient.SqlConnection) As clsDbDISCOUNTREASON.clsDtDISCOUNTREASON

    Using objTrace As New TraceObject

      Try

        'Create SQL command
        Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DISCOUNTREASON] ORDER BY " & strOrderBy

        'Create command
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

          'Set Command timeout
          scCommand.CommandTimeout = 5

          'Create data adapter
          Using saDatabase As New SqlClient.SqlDataAdapter(scCommand)

            'Create and fill datatable
            GetDataTableSort = New clsDbDISCOUNTREASON.clsDtDISCOUNTREASON
            saDatabase.Fill(GetDataTableSort)

          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException

        objTrace.Exception(ex)
        Throw

      Catch ex As Exception

        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & ex.Message, ex)

      End Try

    End Using

  End Function

  ''' <summary>
  ''' Returns a datatable containing all table data.
  ''' </summary>
  ''' <returns>clsDbDISCOUNTREASON.clsDtDISCOUNTREASON</returns>
  ''' <remarks>You may pass in as many parameters as necessary to perform a concatenated (Column = @Column AND...) SQL SELECT statement.  Pass in parameters in the order in which they appear in the Data Access Method.</remarks>
  Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbDISCOUNTREASON.clsDtDISCOUNTREASON

    Using objTrace As New TraceObject

      Try

        'Create SQL command And WhereClauses collection
        Dim strSql As String
        Dim spParam As SqlClient.SqlParameter

        Dim strWhereClauses As New List(Of String)

        'Construct SQL
        strSql = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DISCOUNTREASON]"

        'Construct WHERE clauses And populate WhereClauses collection
        For Each spParam In aspParams

          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' The name-to-column rule is the same as in GetRecord. With no parameters, every row is
          ' returned.
          strWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

        Next

        'Set WHERE clauses in SQL command
        If strWhereClauses.Count > 0 Then strSql += " WHERE " & Join(strWhereClauses.ToArray, " AND ")

        'Create command
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

          'Set Command timeout
          scCommand.CommandTimeout = 5

          'Add command parameters
          scCommand.Parameters.AddRange(aspParams)

          'Create data adapter
          Using saDatabase As New SqlClient.SqlDataAdapter(scCommand)

            'Create and fill datatable
            GetDataTable = New clsDbDISCOUNTREASON.clsDtDISCOUNTREASON
            saDatabase.Fill(GetDataTable)

          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException

        objTrace.Exception(ex)
        Throw

      Catch ex As Exception

        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & ex.Message, ex)

      End Try

    End Using

  End Function

  ''' <summary>
  ''' Returns a datatable containing all table data.
  ''' </summary>
  ''' <returns>clsDbDISCOUNTREASON.clsDtDISCOUNTREASON</returns>
  ''' <remarks>You may pass in as many parameters as necessary to perform a concatenated (Column = @Column AND...) SQL SELECT statement.  Pass in parameters in the order in which they appear in the Data Access Method.</remarks>
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                  ByVal scConnection As SqlClient.SqlConnection, _
                                  ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbDISCOUNTREASON.clsDtDISCOUNTREASON

    Using objTrace As New TraceObject

      Try

        'Create SQL command And WhereClauses collection
        Dim strSql As String
        Dim spParam As SqlClient.SqlParameter

        Dim strWhereClauses As New List(Of String)

        'Construct SQL
        strSql = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DISCOUNTREASON]"

        'Construct WHERE clauses And populate WhereClauses collection
        For Each spParam In aspParams

          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' The name-to-column rule is the same as in GetRecord. The conditions must be built
          ' before ORDER BY is appended.
          strWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

        Next

        'Set WHERE clauses in SQL command
        If strWhereClauses.Count > 0 Then strSql += " WHERE " & Join(strWhereClauses.ToArray, " AND ")

        'Set ORDER BY in SQL command
        strSql = strSql & " ORDER BY " & strOrderBy

        'Create command
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

          'Set Command timeout
          scCommand.CommandTimeout = 5

          'Add command parameters
          scCommand.Parameters.AddRange(aspParams)

          'Create data adapter
          Using saDatabase As New SqlClient.SqlDataAdapter(scCommand)

            'Create and fill datatable
            GetDataTableSort = New clsDbDISCOUNTREASON.clsDtDISCOUNTREASON
            saDatabase.Fill(GetDataTableSort)

          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException

        objTrace.Exception(ex)
        Throw

      Catch ex As Exception

        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & ex.Message, ex)

      End Try

    End Using

  End Function

  ''' <summary>
  ''' Returns a datatable containing all table data.
  ''' </summary>
  ''' <returns>clsDbDISCOUNTREASON.clsDtDISCOUNTREASON</returns>
  ''' <remarks>You may pass in as many parameters as necessary to perform a concatenated (Column LIKE @Column AND...) SQL SELECT statement.  Pass in parameters in the order in which they appear in the Data Access Method.</remarks>
  Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbDISCOUNTREASON.clsDtDISCOUNTREASON

    Using objTrace As New TraceObject

      Try

        'Create SQL command And WhereClauses collection
        Dim strSql As String
        Dim spParam As SqlClient.SqlParameter

        Dim strWhereClauses As New List(Of String)

        'Construct SQL
        strSql = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DISCOUNTREASON]"

        'Construct WHERE clauses and populate WhereClauses collection
        For Each spParam In aspParams

          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' The LIKE rule is the same as in GetRecordLike. Non-string values, DBNull included, use
          ' "=".
          If TypeOf spParam.Value Is String Then
            strWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            strWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
          End If

        Next

        'Set WHERE clauses in SQL command
        If strWhereClauses.Count > 0 Then strSql += " WHERE " & Join(strWhereClauses.ToArray, " AND ")

        'Create command
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

          'Set Command timeout
          scCommand.CommandTimeout = 5

          'Add command parameters
          scCommand.Parameters.AddRange(aspParams)

          'Create data adapter
          Using saDatabase As New SqlClient.SqlDataAdapter(scCommand)

            'Create and fill datatable
            GetDataTableLike = New clsDbDISCOUNTREASON.clsDtDISCOUNTREASON
            saDatabase.Fill(GetDataTableLike)

          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException

        objTrace.Exception(ex)
        Throw

      Catch ex As Exception

        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & ex.Message, ex)

      End Try

    End Using

  End Function

  ''' <summary>
  ''' Returns a datatable containing all table data.
  ''' </summary>
  ''' <returns>clsDbDISCOUNTREASON.clsDtDISCOUNTREASON</returns>
  ''' <remarks>You may pass in as many parameters as necessary to perform a concatenated (Column LIKE @Column AND...) SQL SELECT statement.  Pass in parameters in the order in which they appear in the Data Access Method.</remarks>
  Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
                                  ByVal scConnection As SqlClient.SqlConnection, _
                                  ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbDISCOUNTREASON.clsDtDISCOUNTREASON

    Using objTrace As New TraceObject

      Try

        'Create SQL command And WhereClauses collection
        Dim strSql As String
        Dim spParam As SqlClient.SqlParameter

        Dim strWhereClauses As New List(Of String)

        'Construct SQL
        strSql = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DISCOUNTREASON]"

        'Construct WHERE clauses And populate WhereClauses collection
        For Each spParam In aspParams

          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' The LIKE rule is the same as in GetRecordLike. ORDER BY is appended after these
          ' conditions.
          If TypeOf spParam.Value Is String Then
            strWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            strWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
          End If

        Next

        'Set WHERE clauses in SQL command
        If strWhereClauses.Count > 0 Then strSql += " WHERE " & Join(strWhereClauses.ToArray, " AND ")

        'Set ORDER BY in SQL command
        strSql = strSql & " ORDER BY " & strOrderBy

        'Create command
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

          'Set Command timeout
          scCommand.CommandTimeout = 5

          'Add command parameters
          scCommand.Parameters.AddRange(aspParams)

          'Create data adapter
          Using saDatabase As New SqlClient.SqlDataAdapter(scCommand)

            'Create and fill datatable
            GetDataTableLikeSort = New clsDbDISCOUNTREASON.clsDtDISCOUNTREASON
            saDatabase.Fill(GetDataTableLikeSort)

          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException

        objTrace.Exception(ex)
        Throw

      Catch ex As Exception

        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & ex.Message, ex)

      End Try

    End Using

  End Function

#End Region

End Class
