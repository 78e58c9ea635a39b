Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbConfig

#Region "Generated Code::Constructors and destructors"
#End Region



#Region "Generated Code::Member Procedures"
#Region "Member Procedures: ""Select"""

  ''' <summary>
  ''' Guards text that is spliced straight into an ORDER BY, since that clause cannot be sent as a
  ''' parameter. The pattern accepts one or more comma-separated column references. Each is a bare
  ''' word or a bracketed name, optionally dot-qualified and optionally followed by ASC or DESC in
  ''' any case. For example "fldConfigKey DESC, [Config].[fldConfigValue]" passes, while
  ''' "fldConfigKey;" or "fldConfigKey DESC DESC" fails. Nothing, an empty string and whitespace
  ''' alone are rejected because at least one column is required. Inside brackets any character
  ''' except ']' is accepted.
  ''' </summary>
  Private Shared Function SafeOrderBy(ByVal strOrderBy As String) As String
    'Only column names, optionally qualified and followed by ASC or DESC, separated by commas
    If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, _
        "^\s*(\[[^\]]+\]|\w+)(\.(\[[^\]]+\]|\w+))*(\s+(ASC|DESC))?(\s*,\s*(\[[^\]]+\]|\w+)(\.(\[[^\]]+\]|\w+))*(\s+(ASC|DESC))?)*\s*$", _
        RegexOptions.IgnoreCase) Then
      ' Callers in this class invoke this inside their Try blocks, so outside code receives this
      ' exception wrapped as the inner exception of an ApplicationException.
      Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
    End If
    ' The input is returned unchanged, so the caller's casing and spacing appear verbatim in the
    ' SQL text.
    Return strOrderBy
  End Function

  ''' <summary>
  ''' Returns the first row of the unfiltered SELECT, or Nothing when Config has no rows. No ORDER
  ''' BY is given, so when there are several rows the database decides which one comes first.
  ''' </summary>
  Friend Shared Function [GetDataRow]() As clsDrConfig
    ' The trace object encloses the whole body and is disposed after the Return or after an
    ' exception leaves the method.
    Using objTrace As New TraceObject
      Try
        ' Stays Nothing unless the fill produces at least one row; that Nothing is the not-found
        ' result, not an error.
        Dim drConfig As clsDrConfig = Nothing
        'Create database command object
        Dim strSQL As String = _
            "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
            "FROM [Config]"
        ' Each call gets a connection of its own, and the Using disposes it even when Fill throws,
        ' a path the explicit Close below never reaches.
        Using sqlCon As New SqlConnection(g_strConnectionString)
          sqlCon.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlCon)
            ' Sixty seconds, twice the SqlCommand default of 30, before the query is abandoned
            ' with a timeout error that the general Catch wraps.
            sqlCmd.CommandTimeout = 60
            'Fill data
            Using sqlDA As New SqlDataAdapter(sqlCmd)
              ' The cast below relies on clsDtConfig creating its rows as clsDrConfig; otherwise
              ' CType throws InvalidCastException, which is wrapped like any other failure.
              Using dtConfig As New clsDtConfig
                sqlDA.Fill(dtConfig)
                'Get data
                If dtConfig.Rows.Count > 0 Then
                  drConfig = CType(dtConfig.Rows(0), clsDrConfig)
                End If
              End Using
            End Using
          End Using
          ' Reached only when every step succeeded; on failure the enclosing Using disposes the
          ' connection instead.
          sqlCon.Close()
        End Using

        Return drConfig
      Catch exThreadAbort As System.Threading.ThreadAbortException
        ' This clause must precede the general Catch, because VB tests Catch clauses in order; the
        ' abort is traced and rethrown with its own type.
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        ' Connection, timeout, SQL and cast errors all reach callers as ApplicationException, with
        ' the table name prefixed to the message and the original kept as InnerException.
        Throw New ApplicationException( _
            "clsDbConfig.GetDataRow: Error retrieving data from table ""Config"": " & _
            ex.Message, ex)
      End Try
    End Using
  End Function

  Friend Shared Function [GetDataRow](ByVal ParamArray aspParams() As SqlParameter) As clsDrConfig
    Using objTrace As New TraceObject
      Try
        Dim drConfig As clsDrConfig = Nothing
        'Create database command object
        Dim strWhere As New List(Of String)
        Dim strSQL As String = _
            "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
            "FROM [Config]"
        For Each parameter As SqlParameter In aspParams
          ' A name without '@' is refused because the same name serves both as the placeholder
          ' written into the SQL text and as the parameter attached to the command.
          If Not parameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException( _
                "Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
          Else
            ' Trim strips '@' from both ends, so "@fldConfigKey" becomes the column
            ' [fldConfigKey]. Only the name goes into the SQL text; the value travels as a
            ' parameter.
            strWhere.Add( _
                "[" & parameter.ParameterName.Trim("@"c) & "] = " & _
                parameter.ParameterName)
          End If
        Next
        If strWhere.Count > 0 Then
          ' Joining with " AND " means a row must match every parameter; no OR form exists.
          strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
        End If

        Using sqlCon As New SqlConnection(g_strConnectionString)
          sqlCon.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlCon)
            ' Sixty-second timeout as above. The caller's own SqlParameter objects are attached
            ' next, so their names are exactly the placeholders written into the WHERE text.
            sqlCmd.CommandTimeout = 60
            'Add parameter values.
            sqlCmd.Parameters.AddRange(aspParams)
            'Fill data
            Using sqlDA As New SqlDataAdapter(sqlCmd)
              Using dtConfig As New clsDtConfig
                ' If several rows match, only the first is kept; with no match the result stays
                ' Nothing.
                sqlDA.Fill(dtConfig)
                'Get data
                If dtConfig.Rows.Count > 0 Then
                  drConfig = CType(dtConfig.Rows(0), clsDrConfig)
                End If
              End Using
            End Using
          End Using
          sqlCon.Close()
        End Using

        Return drConfig
      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        ' The '@' check above is inside this Try, so its error arrives wrapped, e.g.
        ' "clsDbConfig.GetDataRow: Error retrieving data from table "Config": Parameter name
        ' missing leading '@'. Parameter: fldConfigKey".
        Throw New ApplicationException( _
            "clsDbConfig.GetDataRow: Error retrieving data from table ""Config"": " & _
            ex.Message, ex)
      End Try
    End Using
  End Function

  ''' This subprocedure will execute a SELECT command on the database for table Config
  ''' Parameters to select appropriate data
  Friend Shared Function [GetDataRowLike](ByVal ParamArray aspParams() As SqlParameter) As clsDrConfig
    ' Works like the parameter overload of GetDataRow, except that a parameter whose value is a
    ' String is compared with LIKE, so the caller puts wildcards in the value. A value "Mail%" for
    ' @fldConfigKey yields [fldConfigKey] LIKE @fldConfigKey and matches keys starting with Mail.
    ' An Integer value or DBNull.Value still gets '='.
    Using objTrace As New TraceObject
      Try
        Dim drConfig As clsDrConfig = Nothing
        'Create database command object
        Dim strWhere As New List(Of String)
        Dim strSQL As String = _
            "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
            "FROM [Config]"
        For Each parameter As SqlParameter In aspParams
          If Not parameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException( _
                "Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
          Else
            ' The test looks at the runtime type of Value, not at the parameter's SqlDbType, so
            ' any String value gets LIKE whatever type the parameter declares.
            If TypeOf parameter.Value Is String Then
              strWhere.Add( _
                  "[" & parameter.ParameterName.Trim("@"c) & "] LIKE " & _
                  parameter.ParameterName)
            Else
              strWhere.Add( _
                  "[" & parameter.ParameterName.Trim("@"c) & "] = " & _
                  parameter.ParameterName)
            End If
          End If
        Next
        If strWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
        End If

        Using sqlCon As New SqlConnection(g_strConnectionString)
          sqlCon.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlCon)
            sqlCmd.CommandTimeout = 60
            'Add parameter values.
            sqlCmd.Parameters.AddRange(aspParams)
            'Fill data
            Using sqlDA As New SqlDataAdapter(sqlCmd)
              Using dtConfig As New clsDtConfig
                sqlDA.Fill(dtConfig)
                'Get data
                If dtConfig.Rows.Count > 0 Then
                  ' Only the first match is returned, so a broad pattern such as "%" yields
                  ' whichever matching row the database returns first.
                  drConfig = CType(dtConfig.Rows(0), clsDrConfig)
                End If
              End Using
            End Using
          End Using
          sqlCon.Close()
        End Using

        Return drConfig
      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        ' The prefix reads GetDataRow, so log text alone does not tell this method apart from the
        ' GetDataRow overloads.
        Throw New ApplicationException( _
            "clsDbConfig.GetDataRow: Error retrieving data from table ""Config"": " & _
            ex.Message, ex)
      End Try
    End Using
  End Function

  ''' This subprocedure will execute a SELECT command on the database for table Config
  ''' Field: [fldConfigKey]
  Friend Shared Function [GetDataRow]( _
      ByVal strfldConfigKey As String) As clsDrConfig

    ' Looks up by fldConfigKey with a fixed query whose only variable part is a parameter; returns
    ' the first match or Nothing.
    Using objTrace As New TraceObject
      Try
        Dim drConfig As clsDrConfig = Nothing
        'Create database command object
        Dim strSQL As String = _
            "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
            "FROM [Config] " & _
            "WHERE [fldConfigKey] = @fldConfigKey"
        Using sqlCon As New SqlConnection(g_strConnectionString)
          sqlCon.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlCon)
            ' AddWithValue on the next lines infers nvarchar from the String argument. A Nothing
            ' key leaves the parameter without a value, which SqlClient rejects as not supplied,
            ' so the call ends in a wrapped ApplicationException rather than a Nothing result.
            sqlCmd.CommandTimeout = 60
            'Add parameters
            sqlCmd.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
            'Fill data
            Using sqlDA As New SqlDataAdapter(sqlCmd)
              Using dtConfig As New clsDtConfig
                sqlDA.Fill(dtConfig)
                'Get data
                If dtConfig.Rows.Count > 0 Then
                  drConfig = CType(dtConfig.Rows(0), clsDrConfig)
                End If
              End Using
            End Using
          End Using
          sqlCon.Close()
        End Using

        Return drConfig
      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException( _
            "clsDbConfig.GetDataRow: Error retrieving data from table ""Config"": " & _
            ex.Message, ex)
      End Try
    End Using
  End Function

  ''' This subprocedure will execute a SELECT command on the database for table Config
  Friend Shared Function [GetDataTable]() As clsDtConfig
    ' Returns all Config rows in a new clsDtConfig, or an empty table when Config has none; on
    ' success the result is never Nothing. Unlike the row methods, this one does not dispose the
    ' table, so the caller owns it.
    Using objTrace As New TraceObject
      Try
        ' No initializer is needed, because any path that skips the assignment below leaves
        ' through a Catch before the Return.
        Dim dtConfig As clsDtConfig
        'Create database command object
        Dim strSQL As String = _
            "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
            "FROM [Config]"
        Using sqlCon As New SqlConnection(g_strConnectionString)
          sqlCon.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlCon)
            sqlCmd.CommandTimeout = 60
            'Fill data
            Using sqlDA As New SqlDataAdapter(sqlCmd)
              dtConfig = New clsDtConfig()
              ' Fill maps result columns by name onto the columns of the table passed in, so the
              ' typed columns receive the three selected fields.
              sqlDA.Fill(dtConfig)
            End Using
          End Using
          sqlCon.Close()
        End Using

        Return dtConfig
      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException( _
            "clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & _
            ex.Message, ex)
      End Try
    End Using
  End Function

  ''' This subprocedure will execute a SELECT command on the database for table Config
  Friend Shared Function [GetDataTableSort]( _
      ByVal strOrderBy As String) As clsDtConfig
    ' Returns the whole table in the order given by the caller's ORDER BY text. SafeOrderBy vets
    ' that text while the SQL string is built, so an invalid clause fails before any connection
    ' opens. For "fldConfigValue DESC" the SQL ends with ORDER BY fldConfigValue DESC.
    Using objTrace As New TraceObject
      Try
        Dim dtConfig As clsDtConfig
        'Create database command object
        Dim strSQL As String = _
            "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
            "FROM [Config] " & _
            "ORDER BY " & SafeOrderBy(strOrderBy)
        Using sqlCon As New SqlConnection(g_strConnectionString)
          sqlCon.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlCon)
            sqlCmd.CommandTimeout = 60
            'Fill data
            Using sqlDA As New SqlDataAdapter(sqlCmd)
              dtConfig = New clsDtConfig()
              sqlDA.Fill(dtConfig)
            End Using
          End Using
          sqlCon.Close()
        End Using

        Return dtConfig
      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException( _
            "clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & _
            ex.Message, ex)
      End Try
    End Using
  End Function

  ''' This subprocedure will execute a SELECT command on the database for table Config
  ''' SQL Parameters to enhance select statement
  Friend Shared Function [GetDataTable](ByVal ParamArray aspParams() As SqlParameter) As clsDtConfig
    ' Returns all rows matching every parameter by equality, with the filter built as in the
    ' parameter overload of GetDataRow. An empty parameter list returns the whole table, like
    ' GetDataTable().
    Using objTrace As New TraceObject
      Try
        Dim dtConfig As clsDtConfig
        'Create database command object
        Dim strWhere As New List(Of String)
        Dim strSQL As String = _
            "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
            "FROM [Config]"
        For Each parameter As SqlParameter In aspParams
          If Not parameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException( _
                "Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
          Else
            strWhere.Add( _
                "[" & parameter.ParameterName.Trim("@"c) & "] = " & _
                parameter.ParameterName)
          End If
        Next
        If strWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
        End If

        Using sqlCon As New SqlConnection(g_strConnectionString)
          sqlCon.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlCon)
            sqlCmd.CommandTimeout = 60
            'Add parameter values.
            sqlCmd.Parameters.AddRange(aspParams)
            'Fill data
            Using sqlDA As New SqlDataAdapter(sqlCmd)
              dtConfig = New clsDtConfig()
              ' Unlike the single-row variants, every matching row is kept.
              sqlDA.Fill(dtConfig)
            End Using
          End Using
          sqlCon.Close()
        End Using

        Return dtConfig
      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException( _
            "clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & _
            ex.Message, ex)
      End Try
    End Using
  End Function

  ''' This subprocedure will execute a SELECT command on the database for table Config
  ''' SQL Parameters to enhance select statement
  Friend Shared Function [GetDataTableSort]( _
      ByVal strOrderBy As String, _
      ByVal ParamArray aspParams() As SqlParameter) As clsDtConfig
    ' Combines the equality filter of GetDataTable(ParamArray) with a vetted ORDER BY. With
    ' @fldConfigKey and "fldConfigValue", the SQL ends WHERE [fldConfigKey] = @fldConfigKey ORDER
    ' BY fldConfigValue.
    Using objTrace As New TraceObject
      Try
        Dim dtConfig As clsDtConfig
        'Create database command object
        Dim strWhere As New List(Of String)
        Dim strSQL As String = _
            "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
            "FROM [Config]"
        For Each parameter As SqlParameter In aspParams
          If Not parameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException( _
                "Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
          Else
            strWhere.Add( _
                "[" & parameter.ParameterName.Trim("@"c) & "] = " & _
                parameter.ParameterName)
          End If
        Next
        If strWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
        End If
        ' Appended after the WHERE, the position SQL requires. SafeOrderBy runs after the loop, so
        ' a parameter missing '@' is reported before an invalid order clause.
        strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)

        Using sqlCon As New SqlConnection(g_strConnectionString)
          sqlCon.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlCon)
            sqlCmd.CommandTimeout = 60
            'Add parameter values.
            sqlCmd.Parameters.AddRange(aspParams)
            'Fill data
            Using sqlDA As New SqlDataAdapter(sqlCmd)
              dtConfig = New clsDtConfig()
              sqlDA.Fill(dtConfig)
            End Using
          End Using
          sqlCon.Close()
        End Using

        Return dtConfig
      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException( _
            "clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & _
            ex.Message, ex)
      End Try
    End Using
  End Function

  ''' This subprocedure will execute a SELECT command on the database for table Config
  ''' SQL Parameters to enhance select statement
  Friend Shared Function [GetDataTableLike](ByVal ParamArray aspParams() As SqlParameter) As clsDtConfig
    ' Returns every row passing the mixed LIKE/equality filter described for GetDataRowLike, not
    ' just the first.
    Using objTrace As New TraceObject
      Try
        Dim dtConfig As clsDtConfig
        'Create database command object
        Dim strWhere As New List(Of String)
        Dim strSQL As String = _
            "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
            "FROM [Config]"
        For Each parameter As SqlParameter In aspParams
          If Not parameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException( _
                "Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
          Else
            ' The choice is made per parameter, so one call can pair a pattern on a text column
            ' with an exact match on another column.
            If TypeOf parameter.Value Is String Then
              strWhere.Add( _
                  "[" & parameter.ParameterName.Trim("@"c) & "] LIKE " & _
                  parameter.ParameterName)
            Else
              strWhere.Add( _
                  "[" & parameter.ParameterName.Trim("@"c) & "] = " & _
                  parameter.ParameterName)
            End If
          End If
        Next
        If strWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
        End If

        Using sqlCon As New SqlConnection(g_strConnectionString)
          sqlCon.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlCon)
            sqlCmd.CommandTimeout = 60
            'Add parameter values.
            sqlCmd.Parameters.AddRange(aspParams)
            'Fill data
            Using sqlDA As New SqlDataAdapter(sqlCmd)
              dtConfig = New clsDtConfig()
              sqlDA.Fill(dtConfig)
            End Using
          End Using
          sqlCon.Close()
        End Using

        Return dtConfig
      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException( _
            "clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & _
            ex.Message, ex)
      End Try
    End Using
  End Function

  ''' This subprocedure will execute a SELECT command on the database for table Config
  ''' SQL Parameters to enhance select statement
  Friend Shared Function [GetDataTableLikeSort]( _
      ByVal strOrderBy As String, _
      ByVal ParamArray aspParams() As SqlParameter) As clsDtConfig
    ' Mixed LIKE/equality filter plus a vetted ORDER BY. With "Mail%" for @fldConfigKey and order
    ' "fldConfigKey", the SQL ends WHERE [fldConfigKey] LIKE @fldConfigKey ORDER BY fldConfigKey.
    Using objTrace As New TraceObject
      Try
        Dim dtConfig As clsDtConfig
        'Create database command object
        Dim strWhere As New List(Of String)
        Dim strSQL As String = _
            "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
            "FROM [Config]"
        For Each parameter As SqlParameter In aspParams
          If Not parameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException( _
                "Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
          Else
            If TypeOf parameter.Value Is String Then
              strWhere.Add( _
                  "[" & parameter.ParameterName.Trim("@"c) & "] LIKE " & _
                  parameter.ParameterName)
            Else
              strWhere.Add( _
                  "[" & parameter.ParameterName.Trim("@"c) & "] = " & _
                  parameter.ParameterName)
            End If
          End If
        Next
        If strWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
        End If
        ' As in the parameterized GetDataTableSort, the ORDER BY goes last and is vetted only
        ' after every parameter name has passed.
        strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)

        Using sqlCon As New SqlConnection(g_strConnectionString)
          sqlCon.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlCon)
            sqlCmd.CommandTimeout = 60
            'Add parameter values.
            sqlCmd.Parameters.AddRange(aspParams)
            'Fill data
            Using sqlDA As New SqlDataAdapter(sqlCmd)
              dtConfig = New clsDtConfig()
              sqlDA.Fill(dtConfig)
            End Using
          End Using
          sqlCon.Close()
        End Using

        Return dtConfig
      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException( _
            "clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & _
            ex.Message, ex)
      End Try
    End Using
  End Function

  ''' This subprocedure will execute a SELECT command on the database for table Config
  ''' Field: [fldConfigKey]
  Friend Shared Function [GetDataTable]( _
      ByVal strfldConfigKey As String) As clsDtConfig
    ' Same key lookup as GetDataRow(String), but every matching row is returned in a table; no
    ' match gives an empty table rather than Nothing.
    Using objTrace As New TraceObject
      Try
        Dim dtConfig As clsDtConfig
        'Create database command object
        Dim strSQL As String = _
            "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
            "FROM [Config] " & _
            "WHERE [fldConfigKey] = @fldConfigKey"
        Using sqlCon As New SqlConnection(g_strConnectionString)
          sqlCon.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlCon)
            ' The key on the following lines travels as a parameter, so its content never becomes
            ' SQL text. A Nothing key fails as described for GetDataRow(String).
            sqlCmd.CommandTimeout = 60
            'Add parameters
            sqlCmd.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
            'Fill data
            Using sqlDA As New SqlDataAdapter(sqlCmd)
              dtConfig = New clsDtConfig()
              sqlDA.Fill(dtConfig)
            End Using
          End Using
          sqlCon.Close()
        End Using

        Return dtConfig
      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException( _
            "clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & _
            ex.Message, ex)
      End Try
    End Using
  End Function

  ''' This subprocedure will execute a SELECT command on the database for table Config
  ''' Field: [fldConfigKey]
  Friend Shared Function [GetDataTableSort]( _
      ByVal strOrderBy As String, _
      ByVal strfldConfigKey As String) As clsDtConfig
    ' The ORDER BY text comes first and the key second. Both are Strings, so swapped arguments
    ' still compile; the key would then be vetted and used as a column name.
    Using objTrace As New TraceObject
      Try
        Dim dtConfig As clsDtConfig
        'Create database command object
        Dim strSQL As String = _
            "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
            "FROM [Config] " & _
            "WHERE [fldConfigKey] = @fldConfigKey " & _
            "ORDER BY " & SafeOrderBy(strOrderBy)
        Using sqlCon As New SqlConnection(g_strConnectionString)
          sqlCon.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlCon)
            sqlCmd.CommandTimeout = 60
            'Add parameters
            sqlCmd.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
            'Fill data
            Using sqlDA As New SqlDataAdapter(sqlCmd)
              dtConfig = New clsDtConfig()
              sqlDA.Fill(dtConfig)
            End Using
          End Using
          sqlCon.Close()
        End Using

        Return dtConfig
      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException( _
            "clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & _
            ex.Message, ex)
      End Try
    End Using
  End Function

  ''' This subprocedure will execute a SELECT command on the database for table Config
  Friend Shared Function [GetDataSet]() As clsDsConfig
    ' Runs the same unfiltered query as GetDataTable(), but fills a new clsDsConfig under the
    ' table name "Config" and leaves ownership with the caller.
    Using objTrace As New TraceObject
      Try
        Dim dsConfig As clsDsConfig
        'Create database command object
        Dim strSQL As String = _
            "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
            "FROM [Config]"
        Using sqlCon As New SqlConnection(g_strConnectionString)
          sqlCon.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlCon)
            sqlCmd.CommandTimeout = 60
            'Fill data
            Using sqlDA As New SqlDataAdapter(sqlCmd)
              dsConfig = New clsDsConfig()
              ' When a table name is given, Fill loads into the data set's table of that name and
              ' creates one if none exists. If clsDsConfig already holds a table called Config,
              ' the rows land there with its typed columns.
              sqlDA.Fill(dsConfig, "Config")
            End Using
          End Using
          sqlCon.Close()
        End Using

        Return dsConfig
      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException( _
            "clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " & _
            ex.Message, ex)
      End Try
    End Using
  End Function

  ''' This subprocedure will execute a SELECT command on the database for table Config
  Friend Shared Function [GetDataSetSort]( _
      ByVal strOrderBy As String) As clsDsConfig
    ' Sorted variant of GetDataSet. The order text is vetted as in GetDataTableSort before the
    ' connection opens, and a rejected clause reaches callers as the inner exception of an
    ' ApplicationException prefixed GetDataSet.
    Using objTrace As New TraceObject
      Try
        Dim dsConfig As clsDsConfig
        'Create database command object
        Dim strSQL As String = _
            "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
            "FROM [Config] " & _
            "ORDER BY " & SafeOrderBy(strOrderBy)
        Using sqlCon As New SqlConnection(g_strConnectionString)
          sqlCon.Open()
          Using sqlCmd As New SqlCommand(strSQL, sqlCon)
            sqlCmd.CommandTimeout = 60
            'Fill data
            Using sqlDA As New SqlDataAdapter(sqlCmd)
              dsConfig = New clsDsConfig()
              sqlDA.Fill(dsConfig, "Config")
            End Using
          End Using
          sqlCon.Close()
        End Using

        Return dsConfig
      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException( _
            "clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " & _
            ex.Message, ex)
      End Try
    End Using
  End Function

#End Region
#End Region

End Class
