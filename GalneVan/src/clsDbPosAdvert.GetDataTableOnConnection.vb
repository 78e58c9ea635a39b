' Reads rows from the PosAdvert table over a SqlConnection supplied by the caller and returns them
' as a single typed row, a typed table or a typed data set. Every query method selects the same
' six columns. It can narrow them with a WHERE clause built from parameter names or with a fixed
' AdvertGuid filter, and can add an ORDER BY clause checked by CheckOrderBy4. It then fills the
' result through a SqlDataAdapter with a 60-second timeout. Each query runs inside a TraceObject
' scope that records failures. A thread abort is rethrown unchanged, and any other error is
' rethrown as an ApplicationException that keeps the original as its inner exception.
Partial Public NotInheritable Class clsDbPosAdvert
  ''' <summary>
  ''' Guards the order text that the Sort methods paste straight into SQL. Null or empty text
  ''' passes, and the caller replaces it with (SELECT NULL). Any other text must match
  ''' g_strOrderByListPattern, or an ArgumentException containing the text is thrown. Inside the
  ''' callers, that exception reaches the general catch and leaves wrapped in an
  ''' ApplicationException.
  ''' </summary>
  Private Shared Sub CheckOrderBy4(strOrderBy As String)
    If String.IsNullOrEmpty(strOrderBy) Then Exit Sub
    If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
      Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
    End If
  End Sub

  ''' <summary>
  ''' Returns the first row of the whole table, or Nothing when the table is empty. With no WHERE
  ''' and no ORDER BY, the server decides which row comes first.
  ''' </summary>
  Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection) As clsDrPosAdvert
    ' The trace scope encloses the whole body, including the Return, so it is disposed only after
    ' the result or the exception has left the Try.
    Using _trace As New modPerformance.TraceObject
      Dim _dr As clsDrPosAdvert = Nothing
      Try
        Dim _strSelect As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
        Using _cmd As New SqlClient.SqlCommand(_strSelect, scConnection)
          ' The timeout is in seconds. A query that runs longer raises a SqlException, which the
          ' general catch below wraps.
          _cmd.CommandTimeout = 60
          Using _da As New SqlClient.SqlDataAdapter(_cmd)
            Using _dt As New clsDtPosAdvert
              ' Fill opens a closed connection and closes it again afterwards, and it leaves an
              ' already open connection open. Either way the connection stays under the caller's
              ' control.
              _da.Fill(_dt)
              ' Only the first row is kept, and any further rows are discarded together with the
              ' table.
              If _dt.Rows.Count > 0 Then _dr = CType(_dt.Rows(0), clsDrPosAdvert)
            End Using
          End Using
        End Using

      Catch _ex1 As Threading.ThreadAbortException
        ' ThreadAbortException is caught before the general catch so that it is logged and
        ' rethrown as its own type. If the general catch came first, it would wrap this exception
        ' too.
        _trace.Exception(_ex1)
        Throw
      Catch _ex2 As Exception
        _trace.Exception(_ex2)
        ' The message names this method and the table. The original exception is kept as
        ' InnerException, so its stack and SQL error details stay available.
        Throw New ApplicationException("clsDbPosAdvert.GetDataRow: Error retrieving data from table ""PosAdvert"": " & _ex2.Message, _ex2)
      End Try
      ' This line is reached only on success, and Nothing here means no row matched.
      Return _dr
    End Using
  End Function

  Friend Shared Function GetDataRow( _
    scConnection As SqlClient.SqlConnection, _
    ParamArray aspParams() As SqlClient.SqlParameter _
  ) As clsDrPosAdvert
    Using _trace As New modPerformance.TraceObject
      Dim _dr As clsDrPosAdvert = Nothing
      Try
        Dim _strSelect As String
        Dim _lstWhere As New List(Of String)
        '------------------------------------------------------------
        ' Build WHERE in this form: FieldName = @ParameterName
        '------------------------------------------------------------
        _strSelect = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
        For Each oParam As SqlClient.SqlParameter In aspParams
          ' The right-hand side of each condition is the parameter name itself. Without the
          ' leading '@' it would read as a column name rather than as a parameter reference.
          If Not oParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
          End If
          ' Trim removes '@' from both ends, so @AdvertGuid becomes the bracketed column
          ' [AdvertGuid]. The name is not checked any further, so it must be a real PosAdvert
          ' column or the server rejects the query.
          _lstWhere.Add(String.Concat("[", oParam.ParameterName.Trim("@"c), "] = ", oParam.ParameterName))
        Next
        '------------------------------------------------------------
        If _lstWhere.Count > 0 Then
          ' Join here is the Visual Basic string join. Conditions are combined only with AND, so a
          ' row must satisfy every parameter.
          _strSelect &= " WHERE " & Join(_lstWhere.ToArray, " AND ")
        End If
        Using _cmd As New SqlClient.SqlCommand(_strSelect, scConnection)
          _cmd.CommandTimeout = 60
          ' The same parameter objects that named the WHERE conditions are attached to the
          ' command. The placeholders in the text therefore always have matching parameters.
          _cmd.Parameters.AddRange(aspParams)
          Using _da As New SqlClient.SqlDataAdapter(_cmd)
            Using _dt As New clsDtPosAdvert
              _da.Fill(_dt)
              If _dt.Rows.Count > 0 Then _dr = CType(_dt.Rows(0), clsDrPosAdvert)
            End Using
          End Using
        End Using

      Catch _ex1 As Threading.ThreadAbortException
        _trace.Exception(_ex1)
        Throw
      Catch _ex2 As Exception
        _trace.Exception(_ex2)
        ' Any other failure lands here and is rewrapped, including the ApplicationException thrown
        ' above for a name without '@'. Callers therefore only ever see an ApplicationException,
        ' with the real cause in InnerException.
        Throw New ApplicationException("clsDbPosAdvert.GetDataRow: Error retrieving data from table ""PosAdvert"": " & _ex2.Message, _ex2)
      End Try
      Return _dr
    End Using
  End Function

  Friend Shared Function GetDataRowLike( _
    scConnection As SqlClient.SqlConnection, _
    ParamArray aspParams() As SqlClient.SqlParameter _
  ) As clsDrPosAdvert
    Using _trace As New modPerformance.TraceObject
      Dim _dr As clsDrPosAdvert = Nothing
      Try
        Dim _strSelect As String
        Dim _lstWhere As New List(Of String)
        '------------------------------------------------------------
        ' Build WHERE in this form: FieldName LIKE @ParameterName
        '------------------------------------------------------------
        _strSelect = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
        For Each oParam As SqlClient.SqlParameter In aspParams
          If Not oParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
          End If
          ' The choice depends on the runtime type of Value, not on SqlDbType. A number supplied
          ' as a String would also be compared with LIKE.
          If TypeOf oParam.Value Is String Then
            _lstWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
          Else
            _lstWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
          End If
        Next
        '------------------------------------------------------------
        If _lstWhere.Count > 0 Then
          _strSelect &= " WHERE " & Join(_lstWhere.ToArray, " AND ")
        End If
        Using _cmd As New SqlClient.SqlCommand(_strSelect, scConnection)
          _cmd.CommandTimeout = 60
          _cmd.Parameters.AddRange(aspParams)
          Using _da As New SqlClient.SqlDataAdapter(_cmd)
            Using _dt As New clsDtPosAdvert
              _da.Fill(_dt)
              If _dt.Rows.Count > 0 Then
                _dr = CType(_dt.Rows(0), clsDrPosAdvert)
              End If
            End Using
          End Using
        End Using

      Catch _ex1 As Threading.ThreadAbortException
        _trace.Exception(_ex1)
        Throw
      Catch _ex2 As Exception
        _trace.Exception(_ex2)
        Throw New ApplicationException("clsDbPosAdvert.GetDataRow: Error retrieving data from table ""PosAdvert"": " & _ex2.Message, _ex2)
      End Try
      Return _dr
    End Using
  End Function

  ''' <summary>
  ''' Returns the first row whose AdvertGuid equals the given value, or Nothing when no row matches.
  ''' </summary>
  Friend Shared Function GetDataRow( _
    scConnection As SqlClient.SqlConnection, _
    guidAdvertGuid As Guid _
  ) As clsDrPosAdvert
    Using _trace As New modPerformance.TraceObject
      Dim _dr As clsDrPosAdvert = Nothing
      Try
        Dim _strSelect As String
        '------------------------------------------------------------
        _strSelect = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] WHERE [AdvertGuid] = @AdvertGuid"
        '------------------------------------------------------------
        Using _cmd As New SqlClient.SqlCommand(_strSelect, scConnection)
          _cmd.CommandTimeout = 60
          ' AddWithValue infers the SQL type from the Guid, so the value is sent as
          ' uniqueidentifier.
          _cmd.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
          Using _da As New SqlClient.SqlDataAdapter(_cmd)
            Using _dt As New clsDtPosAdvert
              _da.Fill(_dt)
              If _dt.Rows.Count > 0 Then _dr = CType(_dt.Rows(0), clsDrPosAdvert)
            End Using
          End Using
        End Using

      Catch _ex1 As Threading.ThreadAbortException
        _trace.Exception(_ex1)
        Throw
      Catch _ex2 As Exception
        _trace.Exception(_ex2)
        Throw New ApplicationException("clsDbPosAdvert.GetDataRow: Error retrieving data from table ""PosAdvert"": " & _ex2.Message, _ex2)
      End Try
      Return _dr
    End Using
  End Function

  ''' <summary>
  ''' Returns every row of the table. Unlike the row methods, the table is created outside any Using
  ''' block and handed back, so the caller owns it. The command and adapter are disposed as the
  ''' Return leaves their blocks.
  ''' </summary>
  Friend Shared Function GetDataTable(scConnection As SqlClient.SqlConnection) As clsDtPosAdvert
    Using _trace As New modPerformance.TraceObject
      Try
        Dim _strSelect As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
        Using _cmd As New SqlClient.SqlCommand(_strSelect, scConnection)
          _cmd.CommandTimeout = 60
          Using _da As New SqlClient.SqlDataAdapter(_cmd)
            Dim _dt As New clsDtPosAdvert
            _da.Fill(_dt)
            Return _dt
          End Using
        End Using

      Catch _ex1 As Threading.ThreadAbortException
        _trace.Exception(_ex1)
        Throw
      Catch _ex2 As Exception
        _trace.Exception(_ex2)
        Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & _ex2.Message, _ex2)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' strOrderBy is raw SQL placed after ORDER BY, for example "[AdvertFrequency] DESC,
  ''' [AdvertFileName]".
  ''' </summary>
  Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlClient.SqlConnection) As clsDtPosAdvert
    Using _trace As New modPerformance.TraceObject
      Try
        ' The order text is checked before it is concatenated, so text the pattern rejects never
        ' reaches the server.
        CheckOrderBy4(strOrderBy)
        ' Empty order text becomes ORDER BY (SELECT NULL), which keeps the statement valid without
        ' imposing any order. For example, Nothing produces ... FROM [PosAdvert] ORDER BY (SELECT
        ' NULL).
        Dim _strSelect As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using _cmd As New SqlClient.SqlCommand(_strSelect, scConnection)
          _cmd.CommandTimeout = 60
          Using _da As New SqlClient.SqlDataAdapter(_cmd)
            Dim _dt As New clsDtPosAdvert
            _da.Fill(_dt)
            Return _dt
          End Using
        End Using

      Catch _ex1 As Threading.ThreadAbortException
        _trace.Exception(_ex1)
        Throw
      Catch _ex2 As Exception
        _trace.Exception(_ex2)
        Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & _ex2.Message, _ex2)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Returns every row that matches all parameters by equality, using the same name-to-column rule
  ''' as GetDataRow. An empty parameter list returns the whole table.
  ''' </summary>
  Friend Shared Function GetDataTable( _
    scConnection As SqlClient.SqlConnection, _
    ParamArray aspParams() As SqlClient.SqlParameter _
  ) As clsDtPosAdvert
    Using _trace As New modPerformance.TraceObject
      Try
        Dim _strSelect As String
        Dim _lstWhere As New List(Of String)
        '------------------------------------------------------------
        ' Build WHERE in this form: FieldName = @ParameterName
        '------------------------------------------------------------
        _strSelect = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
        For Each oParam As SqlClient.SqlParameter In aspParams
          If Not oParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
          End If
          _lstWhere.Add(String.Concat("[", oParam.ParameterName.Trim("@"c), "] = ", oParam.ParameterName))
        Next
        '------------------------------------------------------------
        If _lstWhere.Count > 0 Then
          _strSelect &= " WHERE " & Join(_lstWhere.ToArray, " AND ")
        End If
        Using _cmd As New SqlClient.SqlCommand(_strSelect, scConnection)
          _cmd.CommandTimeout = 60
          _cmd.Parameters.AddRange(aspParams)
          Using _da As New SqlClient.SqlDataAdapter(_cmd)
            Dim _dt As New clsDtPosAdvert
            _da.Fill(_dt)
            Return _dt
          End Using
        End Using

      Catch _ex1 As Threading.ThreadAbortException
        _trace.Exception(_ex1)
        Throw
      Catch _ex2 As Exception
        _trace.Exception(_ex2)
        Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & _ex2.Message, _ex2)
      End Try
    End Using
  End Function

  Friend Shared Function GetDataTableSort( _
    strOrderBy As String, _
    scConnection As SqlClient.SqlConnection, _
    ParamArray aspParams() As SqlClient.SqlParameter _
  ) As clsDtPosAdvert
    Using _trace As New modPerformance.TraceObject
      Try
        Dim _strSelect As String
        Dim _lstWhere As New List(Of String)
        '------------------------------------------------------------
        ' Build WHERE in this form: FieldName = @ParameterName
        '------------------------------------------------------------
        _strSelect = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
        For Each oParam As SqlClient.SqlParameter In aspParams
          If Not oParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
          End If
          _lstWhere.Add(String.Concat("[", oParam.ParameterName.Trim("@"c), "] = ", oParam.ParameterName))
        Next
        '------------------------------------------------------------
        If _lstWhere.Count > 0 Then
          _strSelect &= " WHERE " & Join(_lstWhere.ToArray, " AND ")
        End If
        ' Parameter names are validated in the loop above first, so a bad name is reported before
        ' bad order text.
        CheckOrderBy4(strOrderBy)
        _strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using _cmd As New SqlClient.SqlCommand(_strSelect, scConnection)
          _cmd.CommandTimeout = 60
          _cmd.Parameters.AddRange(aspParams)
          Using _da As New SqlClient.SqlDataAdapter(_cmd)
            Dim _dt As New clsDtPosAdvert
            _da.Fill(_dt)
            Return _dt
          End Using
        End Using

      Catch _ex1 As Threading.ThreadAbortException
        _trace.Exception(_ex1)
        Throw
      Catch _ex2 As Exception
        _trace.Exception(_ex2)
        Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & _ex2.Message, _ex2)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Table form of GetDataRowLike: string parameters use LIKE and others use =, and all matching
  ''' rows are returned rather than only the first.
  ''' </summary>
  Friend Shared Function GetDataTableLike( _
    scConnection As SqlClient.SqlConnection, _
    ParamArray aspParams() As SqlClient.SqlParameter _
  ) As clsDtPosAdvert
    Using _trace As New modPerformance.TraceObject
      Try
        Dim _strSelect As String
        Dim _lstWhere As New List(Of String)
        '------------------------------------------------------------
        ' Build WHERE in this form: FieldName LIKE @ParameterName
        '------------------------------------------------------------
        _strSelect = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
        For Each oParam As SqlClient.SqlParameter In aspParams
          If Not oParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
          End If
          ' As in GetDataRowLike, only a String value switches the condition to LIKE. A DBNull or
          ' Boolean value keeps =.
          If TypeOf oParam.Value Is String Then
            _lstWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
          Else
            _lstWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
          End If
        Next
        '------------------------------------------------------------
        If _lstWhere.Count > 0 Then
          _strSelect &= " WHERE " & Join(_lstWhere.ToArray, " AND ")
        End If
        Using _cmd As New SqlClient.SqlCommand(_strSelect, scConnection)
          _cmd.CommandTimeout = 60
          _cmd.Parameters.AddRange(aspParams)
          Using _da As New SqlClient.SqlDataAdapter(_cmd)
            Dim _dt As New clsDtPosAdvert
            _da.Fill(_dt)
            Return _dt
          End Using
        End Using

      Catch _ex1 As Threading.ThreadAbortException
        _trace.Exception(_ex1)
        Throw
      Catch _ex2 As Exception
        _trace.Exception(_ex2)
        Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & _ex2.Message, _ex2)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Applies the LIKE filter and then a checked ORDER BY, appended after the WHERE clause as in the
  ''' equality form of GetDataTableSort.
  ''' </summary>
  Friend Shared Function GetDataTableLikeSort( _
    strOrderBy As String, _
    scConnection As SqlClient.SqlConnection, _
    ParamArray aspParams() As SqlClient.SqlParameter _
  ) As clsDtPosAdvert
    Using _trace As New modPerformance.TraceObject
      Try
        Dim _strSelect As String
        Dim _lstWhere As New List(Of String)
        '------------------------------------------------------------
        ' Build WHERE in this form: FieldName LIKE @ParameterName
        '------------------------------------------------------------
        _strSelect = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
        For Each oParam As SqlClient.SqlParameter In aspParams
          If Not oParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
          End If
          If TypeOf oParam.Value Is String Then
            _lstWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
          Else
            _lstWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
          End If
        Next
        '------------------------------------------------------------
        If _lstWhere.Count > 0 Then
          _strSelect &= " WHERE " & Join(_lstWhere.ToArray, " AND ")
        End If
        ' The order check comes after the parameter loop, so an '@' error takes precedence over an
        ' order error.
        CheckOrderBy4(strOrderBy)
        _strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using _cmd As New SqlClient.SqlCommand(_strSelect, scConnection)
          _cmd.CommandTimeout = 60
          _cmd.Parameters.AddRange(aspParams)
          Using _da As New SqlClient.SqlDataAdapter(_cmd)
            Dim _dt As New clsDtPosAdvert
            _da.Fill(_dt)
            Return _dt
          End Using
        End Using

      Catch _ex1 As Threading.ThreadAbortException
        _trace.Exception(_ex1)
        Throw
      Catch _ex2 As Exception
        _trace.Exception(_ex2)
        Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & _ex2.Message, _ex2)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Returns every row whose AdvertGuid equals the value as a table, which the caller owns. The
  ''' table is empty when nothing matches.
  ''' </summary>
  Friend Shared Function GetDataTable( _
    scConnection As SqlClient.SqlConnection, _
    guidAdvertGuid As Guid _
  ) As clsDtPosAdvert
    Using _trace As New modPerformance.TraceObject
      Try
        Dim _strSelect As String
        '------------------------------------------------------------
        _strSelect = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] WHERE [AdvertGuid] = @AdvertGuid"
        '------------------------------------------------------------
        Using _cmd As New SqlClient.SqlCommand(_strSelect, scConnection)
          _cmd.CommandTimeout = 60
          _cmd.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
          Using _da As New SqlClient.SqlDataAdapter(_cmd)
            Dim _dt As New clsDtPosAdvert
            _da.Fill(_dt)
            Return _dt
          End Using
        End Using

      Catch _ex1 As Threading.ThreadAbortException
        _trace.Exception(_ex1)
        Throw
      Catch _ex2 As Exception
        _trace.Exception(_ex2)
        Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & _ex2.Message, _ex2)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Even a filter on a single Guid needs valid order text.
  ''' </summary>
  Friend Shared Function GetDataTableSort( _
    strOrderBy As String, _
    scConnection As SqlClient.SqlConnection, _
    guidAdvertGuid As Guid _
  ) As clsDtPosAdvert
    Using _trace As New modPerformance.TraceObject
      Try
        Dim _strSelect As String
        '------------------------------------------------------------
        CheckOrderBy4(strOrderBy)
        ' The WHERE clause is fixed here, so the checked order text, or (SELECT NULL) when it is
        ' empty, goes directly after it.
        _strSelect = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] WHERE [AdvertGuid] = @AdvertGuid ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        '------------------------------------------------------------
        Using _cmd As New SqlClient.SqlCommand(_strSelect, scConnection)
          _cmd.CommandTimeout = 60
          _cmd.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
          Using _da As New SqlClient.SqlDataAdapter(_cmd)
            Dim _dt As New clsDtPosAdvert
            _da.Fill(_dt)
            Return _dt
          End Using
        End Using

      Catch _ex1 As Threading.ThreadAbortException
        _trace.Exception(_ex1)
        Throw
      Catch _ex2 As Exception
        _trace.Exception(_ex2)
        Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & _ex2.Message, _ex2)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Returns all rows inside a new typed data set that the caller owns.
  ''' </summary>
  Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection) As clsDsPosAdvert
    Using _trace As New modPerformance.TraceObject
      Try
        Dim _strSelect As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
        Using _cmd As New SqlClient.SqlCommand(_strSelect, scConnection)
          _cmd.CommandTimeout = 60
          Using _da As New SqlClient.SqlDataAdapter(_cmd)
            Dim _ds As New clsDsPosAdvert
            ' Giving the source table name PosAdvert makes the adapter fill the data set's table
            ' of that name, creating one only if the set has none.
            _da.Fill(_ds, "PosAdvert")
            Return _ds
          End Using
        End Using

      Catch _ex1 As Threading.ThreadAbortException
        _trace.Exception(_ex1)
        Throw
      Catch _ex2 As Exception
        _trace.Exception(_ex2)
        Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & _ex2.Message, _ex2)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Data set form of the unfiltered sorted query, with the same order check and the same (SELECT
  ''' NULL) fallback as GetDataTableSort.
  ''' </summary>
  Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlClient.SqlConnection) As clsDsPosAdvert
    Using _trace As New modPerformance.TraceObject
      Try
        ' The check runs inside the Try, so a rejected order text reaches the caller as an
        ' ApplicationException wrapping the ArgumentException.
        CheckOrderBy4(strOrderBy)
        Dim _strSelect As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using _cmd As New SqlClient.SqlCommand(_strSelect, scConnection)
          _cmd.CommandTimeout = 60
          Using _da As New SqlClient.SqlDataAdapter(_cmd)
            Dim _ds As New clsDsPosAdvert
            _da.Fill(_ds, "PosAdvert")
            Return _ds
          End Using
        End Using

      Catch _ex1 As Threading.ThreadAbortException
        _trace.Exception(_ex1)
        Throw
      Catch _ex2 As Exception
        _trace.Exception(_ex2)
        Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & _ex2.Message, _ex2)
      End Try
    End Using
  End Function

End Class
