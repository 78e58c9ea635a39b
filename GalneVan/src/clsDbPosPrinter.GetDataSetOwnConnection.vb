' Reads rows of the PosPrinter table into either the typed clsDtPosPrinter table or the typed
' clsDsPosPrinter set. Each read opens and closes its own connection from g_strConnectionString.
' Every reader selects the same nine columns; they differ only in the filter: none, one
' PosPrinterID, exact matches built from SqlParameter names, or LIKE matches for string values.
' Sorted variants append an ORDER BY that first passes through ValidatedOrderBy, which throws on
' anything other than column names with ASC or DESC. Calls share no state beyond the global
' connection string. Each failure is logged through its TraceObject and rethrown wrapped in an
' ApplicationException, except thread aborts, which pass through unchanged.
Partial Public NotInheritable Class clsDbPosPrinter

#Region "Read"

#Region "Get Data Table"

  Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosPrinter
    Using objTrace As New TraceObject

      Try

        Dim dt As clsDtPosPrinter
        Dim strSQL As String
        Dim aspParam As SqlClient.SqlParameter

        Dim strWhere As New List(Of String)
        strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
        For Each aspParam In aspParams
          ' The name serves as both column name and placeholder, so it must carry the '@' prefix.
          ' This throw sits inside the Try, so callers see it wrapped as
          ' "clsDbPosPrinter.GetDataTable: Error retrieving data from table "PosPrinter":
          ' Parameter name missing leading '@'. Parameter: ...".
          If Not aspParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
          End If
          ' Trim strips every leading and trailing '@', so "@Name" becomes the column [Name] while
          ' the placeholder keeps the full name. The parameter value itself never enters the SQL
          ' text.
          strWhere.Add("[" & aspParam.ParameterName.Trim(CChar("@")) & "] = " & aspParam.ParameterName)
        Next
        ' With two parameters @Name and @Active the text becomes WHERE [Name] = @Name AND [Active]
        ' = @Active.
        If strWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
        End If
        ' ValidatedOrderBy either returns the text unchanged or throws. A bad sort order therefore
        ' fails here, before any connection exists, and is wrapped like any other error by the
        ' Catch below.
        strSQL &= " ORDER BY " & ValidatedOrderBy(strOrderBy)

        ' Each call creates a new connection. The nested Using blocks dispose the command, adapter
        ' and connection even when Fill throws.
        Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlComm As New SqlClient.SqlCommand(strSQL, sqlConn)
            ' Sixty seconds per execution of this command, replacing the provider's default
            ' timeout.
            sqlComm.CommandTimeout = 60
            ' The caller's parameter objects are attached as they are, so their names must match
            ' the placeholders written into the WHERE text above.
            sqlComm.Parameters.AddRange(aspParams)
            Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlComm)
              dt = New clsDtPosPrinter
              ' The connection is already open, so Fill leaves it open and the Close below ends
              ' it. When nothing matches, the returned table is empty rather than Nothing.
              sqlAdapter.Fill(dt)
            End Using
          End Using
          ' Close is called explicitly; disposal at End Using would also close the connection.
          sqlConn.Close()
        End Using

        Return dt

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        ' All five table readers use this same message prefix, so the cause is found in the
        ' message tail and in the InnerException kept here.
        Throw New ApplicationException("clsDbPosPrinter.GetDataTable: " &
                                        "Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
      End Try

    End Using
  End Function

  ''' <summary>
  ''' Works like the equality reader but has no ORDER BY, and string-valued parameters are compared
  ''' with LIKE. Wildcards must be in the value itself: "%Kitchen%" finds names containing Kitchen,
  ''' while "Kitchen" alone behaves like an equality test.
  ''' </summary>
  Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosPrinter
    Using objTrace As New TraceObject

      Try

        Dim dt As clsDtPosPrinter
        Dim strSQL As String
        Dim aspParam As SqlClient.SqlParameter

        Dim strWhere As New List(Of String)
        strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
        For Each aspParam In aspParams
          If Not aspParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
          End If
          ' The branch depends on the runtime type of Value. A Guid, Boolean or Integer, or a
          ' Value left as Nothing, falls to the = branch.
          If TypeOf aspParam.Value Is String Then
            strWhere.Add("[" & aspParam.ParameterName.Trim(CChar("@")) & "] LIKE " & aspParam.ParameterName)
          Else
            strWhere.Add("[" & aspParam.ParameterName.Trim(CChar("@")) & "] = " & aspParam.ParameterName)
          End If
        Next
        If strWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
        End If

        Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlComm As New SqlClient.SqlCommand(strSQL, sqlConn)
            sqlComm.CommandTimeout = 60
            ' Under LIKE, % and _ inside a string value act as wildcards, so a literal underscore
            ' in a name matches any single character unless the caller escapes it.
            sqlComm.Parameters.AddRange(aspParams)
            Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlComm)
              dt = New clsDtPosPrinter
              sqlAdapter.Fill(dt)
            End Using
          End Using
          sqlConn.Close()
        End Using

        Return dt

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosPrinter.GetDataTable: " &
                                        "Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
      End Try

    End Using
  End Function
  Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosPrinter
    Using objTrace As New TraceObject

      Try

        Dim dt As clsDtPosPrinter
        Dim strSQL As String
        Dim aspParam As SqlClient.SqlParameter

        Dim strWhere As New List(Of String)
        strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
        For Each aspParam In aspParams
          If Not aspParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
          End If
          If TypeOf aspParam.Value Is String Then
            strWhere.Add("[" & aspParam.ParameterName.Trim(CChar("@")) & "] LIKE " & aspParam.ParameterName)
          Else
            strWhere.Add("[" & aspParam.ParameterName.Trim(CChar("@")) & "] = " & aspParam.ParameterName)
          End If
        Next
        If strWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
        End If
        strSQL &= " ORDER BY " & ValidatedOrderBy(strOrderBy)

        Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlComm As New SqlClient.SqlCommand(strSQL, sqlConn)
            sqlComm.CommandTimeout = 60
            sqlComm.Parameters.AddRange(aspParams)
            Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlComm)
              dt = New clsDtPosPrinter
              sqlAdapter.Fill(dt)
            End Using
          End Using
          sqlConn.Close()
        End Using

        Return dt

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosPrinter.GetDataTable: " &
                                        "Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
      End Try

    End Using
  End Function

  ''' <summary>
  ''' Reads by key with fixed SQL text, binding only the Guid. The returned table holds the matching
  ''' rows and is empty when the ID is absent.
  ''' </summary>
  Friend Shared Function GetDataTable(guidPosPrinterID As System.Guid) As clsDtPosPrinter
    Using objTrace As New TraceObject

      Try

        Dim dt As clsDtPosPrinter
        Dim strSQL As String

        strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter] WHERE [PosPrinterID] = @PosPrinterID"

        Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlComm As New SqlClient.SqlCommand(strSQL, sqlConn)
            sqlComm.CommandTimeout = 60
            ' AddWithValue infers the SQL type from the .NET value, so the Guid is sent as a
            ' uniqueidentifier.
            sqlComm.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)
            Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlComm)
              dt = New clsDtPosPrinter
              sqlAdapter.Fill(dt)
            End Using
          End Using
          sqlConn.Close()
        End Using

        Return dt

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosPrinter.GetDataTable: " &
                                        "Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
      End Try

    End Using
  End Function

  ''' <summary>
  ''' Performs the same key lookup with an ORDER BY. The sort text still passes through
  ''' ValidatedOrderBy and can make the call throw even though the filter is fixed.
  ''' </summary>
  Friend Shared Function GetDataTableSort(strOrderBy As String, guidPosPrinterID As System.Guid) As clsDtPosPrinter
    Using objTrace As New TraceObject

      Try

        Dim dt As clsDtPosPrinter
        Dim strSQL As String

        strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter] WHERE [PosPrinterID] = @PosPrinterID" &
                         " ORDER BY " & ValidatedOrderBy(strOrderBy)

        Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlComm As New SqlClient.SqlCommand(strSQL, sqlConn)
            sqlComm.CommandTimeout = 60
            sqlComm.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)
            Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlComm)
              dt = New clsDtPosPrinter
              sqlAdapter.Fill(dt)
            End Using
          End Using
          sqlConn.Close()
        End Using

        Return dt

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosPrinter.GetDataTable: " &
                                        "Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
      End Try

    End Using
  End Function

#End Region

#Region "Get Dataset"

  ''' <summary>
  ''' Reads every row into a new typed dataset with no filter and no order. A call to GetDataSet
  ''' with no arguments resolves to this overload rather than the ParamArray one; both produce the
  ''' same SQL.
  ''' </summary>
  Friend Shared Function GetDataSet() As clsDsPosPrinter
    Using objTrace As New TraceObject

      Try

        Dim ds As clsDsPosPrinter
        Dim strSQL As String

        strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"

        Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlComm As New SqlClient.SqlCommand(strSQL, sqlConn)
            sqlComm.CommandTimeout = 60
            Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlComm)
              ds = New clsDsPosPrinter
              ' Passing the name PosPrinter lets Fill load into the typed dataset's table of that
              ' name instead of adding a table with a default name.
              sqlAdapter.Fill(ds, "PosPrinter")
            End Using
          End Using
          sqlConn.Close()
        End Using

        Return ds

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosPrinter.GetDataSet: " &
                                        "Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
      End Try

    End Using
  End Function

  ''' <summary>
  ''' Reads every row sorted by the validated order. For example, "PrinterType, Name" sorts by type
  ''' and then by name within each type.
  ''' </summary>
  Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsPosPrinter
    Using objTrace As New TraceObject

      Try

        Dim ds As clsDsPosPrinter
        Dim strSQL As String

        strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]" &
                         " ORDER BY " & ValidatedOrderBy(strOrderBy)

        Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlComm As New SqlClient.SqlCommand(strSQL, sqlConn)
            sqlComm.CommandTimeout = 60
            Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlComm)
              ds = New clsDsPosPrinter
              sqlAdapter.Fill(ds, "PosPrinter")
            End Using
          End Using
          sqlConn.Close()
        End Using

        Return ds

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosPrinter.GetDataSet: " &
                                        "Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
      End Try

    End Using
  End Function

  Friend Shared Function GetDataSet(ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPrinter
    Using objTrace As New TraceObject

      Try

        Dim ds As clsDsPosPrinter
        Dim strSQL As String
        Dim aspParam As SqlClient.SqlParameter

        Dim strWhere As New List(Of String)
        strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
        For Each aspParam In aspParams
          If Not aspParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
          End If
          strWhere.Add("[" & aspParam.ParameterName.Trim(CChar("@")) & "] = " & aspParam.ParameterName)
        Next
        If strWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
        End If

        Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlComm As New SqlClient.SqlCommand(strSQL, sqlConn)
            sqlComm.CommandTimeout = 60
            sqlComm.Parameters.AddRange(aspParams)
            Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlComm)
              ds = New clsDsPosPrinter
              sqlAdapter.Fill(ds, "PosPrinter")
            End Using
          End Using
          sqlConn.Close()
        End Using

        Return ds

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosPrinter.GetDataSet: " &
                                        "Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
      End Try

    End Using
  End Function

  ''' <summary>
  ''' Applies the equality filter plus a validated ORDER BY, loading the rows into the PosPrinter
  ''' table of a new typed dataset.
  ''' </summary>
  Friend Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPrinter
    Using objTrace As New TraceObject

      Try

        Dim ds As clsDsPosPrinter
        Dim strSQL As String
        Dim aspParam As SqlClient.SqlParameter

        Dim strWhere As New List(Of String)
        strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
        For Each aspParam In aspParams
          If Not aspParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
          End If
          strWhere.Add("[" & aspParam.ParameterName.Trim(CChar("@")) & "] = " & aspParam.ParameterName)
        Next
        If strWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
        End If
        strSQL &= " ORDER BY " & ValidatedOrderBy(strOrderBy)

        Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlComm As New SqlClient.SqlCommand(strSQL, sqlConn)
            sqlComm.CommandTimeout = 60
            sqlComm.Parameters.AddRange(aspParams)
            Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlComm)
              ds = New clsDsPosPrinter
              sqlAdapter.Fill(ds, "PosPrinter")
            End Using
          End Using
          sqlConn.Close()
        End Using

        Return ds

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosPrinter.GetDataSet: " &
                                        "Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
      End Try

    End Using
  End Function

  Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPrinter
    Using objTrace As New TraceObject

      Try

        Dim ds As clsDsPosPrinter
        Dim strSQL As String
        Dim aspParam As SqlClient.SqlParameter

        Dim strWhere As New List(Of String)
        strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
        For Each aspParam In aspParams
          If Not aspParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
          End If
          If TypeOf aspParam.Value Is String Then
            strWhere.Add("[" & aspParam.ParameterName.Trim(CChar("@")) & "] LIKE " & aspParam.ParameterName)
          Else
            strWhere.Add("[" & aspParam.ParameterName.Trim(CChar("@")) & "] = " & aspParam.ParameterName)
          End If
        Next
        If strWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
        End If

        Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlComm As New SqlClient.SqlCommand(strSQL, sqlConn)
            sqlComm.CommandTimeout = 60
            sqlComm.Parameters.AddRange(aspParams)
            Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlComm)
              ds = New clsDsPosPrinter
              sqlAdapter.Fill(ds, "PosPrinter")
            End Using
          End Using
          sqlConn.Close()
        End Using

        Return ds

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosPrinter.GetDataSet: " &
                                        "Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
      End Try

    End Using
  End Function
  ''' <summary>
  ''' Applies LIKE filtering with a validated ORDER BY into a dataset. The order is checked while
  ''' the text is built, so a bad order throws even when no row would match.
  ''' </summary>
  Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPrinter
    Using objTrace As New TraceObject

      Try

        Dim ds As clsDsPosPrinter
        Dim strSQL As String
        Dim aspParam As SqlClient.SqlParameter

        Dim strWhere As New List(Of String)
        strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
        For Each aspParam In aspParams
          If Not aspParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
          End If
          If TypeOf aspParam.Value Is String Then
            strWhere.Add("[" & aspParam.ParameterName.Trim(CChar("@")) & "] LIKE " & aspParam.ParameterName)
          Else
            strWhere.Add("[" & aspParam.ParameterName.Trim(CChar("@")) & "] = " & aspParam.ParameterName)
          End If
        Next
        If strWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
        End If
        strSQL &= " ORDER BY " & ValidatedOrderBy(strOrderBy)

        Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlComm As New SqlClient.SqlCommand(strSQL, sqlConn)
            sqlComm.CommandTimeout = 60
            sqlComm.Parameters.AddRange(aspParams)
            Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlComm)
              ds = New clsDsPosPrinter
              sqlAdapter.Fill(ds, "PosPrinter")
            End Using
          End Using
          sqlConn.Close()
        End Using

        Return ds

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosPrinter.GetDataSet: " &
                                        "Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
      End Try

    End Using
  End Function

  ''' <summary>
  ''' Performs the key lookup into a new typed dataset. The Guid is the only parameter, and the SQL
  ''' text is identical on every call.
  ''' </summary>
  Friend Shared Function GetDataSet(guidPosPrinterID As System.Guid) As clsDsPosPrinter
    Using objTrace As New TraceObject

      Try

        Dim ds As clsDsPosPrinter
        Dim strSQL As String

        strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter] WHERE [PosPrinterID] = @PosPrinterID"

        Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlComm As New SqlClient.SqlCommand(strSQL, sqlConn)
            sqlComm.CommandTimeout = 60
            sqlComm.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)
            Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlComm)
              ds = New clsDsPosPrinter
              sqlAdapter.Fill(ds, "PosPrinter")
            End Using
          End Using
          sqlConn.Close()
        End Using

        Return ds

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosPrinter.GetDataSet: " &
                                        "Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
      End Try

    End Using
  End Function

  ''' <summary>
  ''' Performs the key lookup with a validated sort order and returns the rows as a dataset.
  ''' </summary>
  Friend Shared Function GetDataSetSort(strOrderBy As String, guidPosPrinterID As System.Guid) As clsDsPosPrinter
    Using objTrace As New TraceObject

      Try

        Dim ds As clsDsPosPrinter
        Dim strSQL As String

        strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter] WHERE [PosPrinterID] = @PosPrinterID" &
                         " ORDER BY " & ValidatedOrderBy(strOrderBy)

        Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)
          sqlConn.Open()
          Using sqlComm As New SqlClient.SqlCommand(strSQL, sqlConn)
            sqlComm.CommandTimeout = 60
            sqlComm.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)
            Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlComm)
              ds = New clsDsPosPrinter
              sqlAdapter.Fill(ds, "PosPrinter")
            End Using
          End Using
          sqlConn.Close()
        End Using

        Return ds

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosPrinter.GetDataSet: " &
                                        "Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
      End Try

    End Using
  End Function

#End Region

  ' Accepts only column names (optionally bracketed or table-qualified) with an optional ASC/DESC.
  Private Shared Function ValidatedOrderBy(strOrderBy As String) As String
    ' Splitting on commas checks each sort item on its own: "Name, [WidthChars] DESC" gives "Name"
    ' and " [WidthChars] DESC", and both are accepted. An empty order, or a trailing comma as in
    ' "Name,", leaves an empty item that the pattern rejects.
    For Each strItem As String In Split(strOrderBy, ",")
      ' The pattern allows only word characters, an optional qualifier before a dot, surrounding
      ' spaces, and ASC or DESC in any letter case. Quotes, semicolons, parentheses and comment
      ' markers all fail. It does not check that the column exists; an unknown name fails later,
      ' when the server runs the query.
      If Not Text.RegularExpressions.Regex.IsMatch(strItem, "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?\s*$",
                                                   Text.RegularExpressions.RegexOptions.IgnoreCase) Then
        ' The message carries the whole input, not just the failing item, and the calling reader
        ' wraps it again.
        Throw New ApplicationException("Invalid sort order: " & strOrderBy)
      End If
    Next
    ' The accepted text is returned unchanged, spacing and case included, and is concatenated
    ' directly into the SQL.
    Return strOrderBy
  End Function

#End Region

End Class
