' Reads the PosSpecials table over ADO.NET and returns the rows as a single row, a typed table or
' a typed data set. Each query method opens and closes its own SqlConnection from
' g_strConnectionString. Every query selects the same four columns, and the variants differ in
' their WHERE clause and in an optional ORDER BY. The WHERE clause is either absent, a fixed
' SpecialID match, or built from caller-supplied SqlParameter names with = or LIKE.
' ValidateOrderBy checks each sort string against a fixed column list before any SQL runs, and
' each query method traces through a TraceObject and rethrows failures wrapped in
' ApplicationException, except ThreadAbortException.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosSpecials


#Region "  Methods  "

  ''' <summary>
  ''' Allowed sort columns, matching the SELECT list used by every query below; a column added to
  ''' the queries must also be added here before it can appear in an ORDER BY.
  ''' </summary>
  Private Shared ReadOnly m_astrOrderByColumns() As String = {"SpecialID", "SpecialName", "SpecialTotal", "SpecialEnabled"}

  ''' <summary>
  ''' Checks a caller-supplied ORDER BY string term by term and returns it unchanged, so the exact
  ''' text (brackets, casing, spacing) is what reaches SQL; any failing term throws
  ''' ApplicationException. Example: "[SpecialTotal] desc, SpecialName" splits into "[SpecialTotal]
  ''' desc" and " SpecialName"; the first gives words [SpecialTotal] and desc, the brackets are
  ''' stripped for the check, SpecialTotal is listed and desc matches DESC; the second trims to one
  ''' listed word, so the whole string passes.
  ''' </summary>
  Private Shared Function ValidateOrderBy(ByVal strOrderBy As String) As String
    ' A null sort string is rejected outright rather than producing an empty ORDER BY clause.
    If strOrderBy Is Nothing Then
      Throw New ApplicationException("Invalid sort order.")
    End If

    ' An empty string or a trailing comma yields an empty term, which has zero words and is
    ' rejected below.
    For Each strTerm As String In strOrderBy.Split(","c)
      ' Words are split only on spaces, so a tab between column and direction leaves a single word
      ' that matches no listed column and fails.
      Dim astrWords() As String = strTerm.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
      ' A term is a column optionally followed by one direction word; three or more words, such as
      ' "SpecialName DESC X", are rejected.
      If astrWords.Length < 1 OrElse astrWords.Length > 2 Then
        Throw New ApplicationException("Invalid sort order: " & strOrderBy)
      End If

      Dim strColumn As String = astrWords(0)
      ' Strips one pair of enclosing brackets for the lookup only; "[]" becomes an empty name and
      ' fails, and a lone "[" is too short to strip and also fails.
      If strColumn.Length > 1 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then
        strColumn = strColumn.Substring(1, strColumn.Length - 2)
      End If

      ' The comparison ignores case, so "specialname" passes and is sent to SQL in that casing.
      If Not m_astrOrderByColumns.Contains(strColumn, StringComparer.OrdinalIgnoreCase) Then
        Throw New ApplicationException("Invalid sort order: " & strOrderBy)
      End If

      ' The direction word, when present, must be ASC or DESC in any casing.
      If astrWords.Length = 2 AndAlso Not (String.Equals(astrWords(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrWords(1), "DESC", StringComparison.OrdinalIgnoreCase)) Then
        Throw New ApplicationException("Invalid sort order: " & strOrderBy)
      End If
    Next

    Return strOrderBy
  End Function

  ''' <summary>
  ''' Fetches all rows and returns the first, or Nothing when the table is empty; with no ORDER BY,
  ''' which row comes first is up to the server.
  ''' </summary>
  Friend Shared Function GetDataRow() As clsDrPosSpecials
    ' The TraceObject spans the whole call and is the channel through which any failure is logged
    ' before it leaves the method.
    Using objTrace As TraceObject = New TraceObject()

      Dim drResult As clsDrPosSpecials = Nothing

      Try

        Dim strSQL As String
        strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
                 "FROM [PosSpecials]"

        ' Each call opens a connection of its own from the shared connection string and releases
        ' it before returning, so no connection state carries over between calls.
        Using objConnection As New SqlConnection(g_strConnectionString)

          objConnection.Open()

          Using objCommand As New SqlCommand(strSQL, objConnection)

            ' Sixty seconds before the command gives up; a timeout surfaces as a SqlException and
            ' is wrapped by the catch below.
            objCommand.CommandTimeout = 60

            Using daDataAdapter As New SqlDataAdapter(objCommand)

              ' Only the first row is kept from this temporary table; the table itself is disposed
              ' when the block ends.
              Using dtPosSpecials As New clsDtPosSpecials

                daDataAdapter.Fill(dtPosSpecials)

                If dtPosSpecials.Rows.Count > 0 Then
                  ' Relies on Option Strict Off: Rows(0) is typed DataRow and is converted to
                  ' clsDrPosSpecials at run time, so a row of another type would raise
                  ' InvalidCastException, reported through the catch below.
                  drResult = dtPosSpecials.Rows(0)
                End If

              End Using

            End Using

          End Using

          ' Explicit close on the success path; if anything throws first, disposing the connection
          ' at End Using still closes it.
          objConnection.Close()

        End Using

      Catch tex As System.Threading.ThreadAbortException
        ' Thread aborts are logged and rethrown as they are, so callers see the abort itself
        ' rather than an ApplicationException.
        objTrace.Exception(tex)
        Throw
      Catch ex As Exception
        ' Any other failure, such as a failed Open, a SQL error or a timeout, is logged and
        ' rethrown wrapped, keeping the original as InnerException and appending its message after
        ' the method name.
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSpecials.GetDataRow: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
      End Try

      Return drResult
    End Using
  End Function

  Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosSpecials
    Using objTrace As TraceObject = New TraceObject()

      Dim drResult As clsDrPosSpecials = Nothing

      Try

        Dim strSQL As String
        Dim slParam As SqlParameter
        Dim slWhere As New List(Of String)

        strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
                 "FROM [PosSpecials]"

        For Each slParam In aspParams
          ' The name must start with '@' because the same name is both the placeholder in the SQL
          ' text and the key that binds the value; this ApplicationException is itself caught and
          ' wrapped below.
          If Not slParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & slParam.ParameterName)
          Else
            ' Trim removes '@' from both ends, so "@SpecialName" yields column SpecialName; the
            ' column name goes into the SQL text verbatim inside brackets, while only the value is
            ' sent as a parameter.
            slWhere.Add("[" & slParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & slParam.ParameterName)
          End If
        Next

        If slWhere.Count > 0 Then
          ' Conditions are joined with AND, so a row must satisfy all of them.
          strSQL += " WHERE " & Join(slWhere.ToArray, " AND ")
        End If

        Using objConnection As New SqlConnection(g_strConnectionString)

          objConnection.Open()

          Using objCommand As New SqlCommand(strSQL, objConnection)

            objCommand.CommandTimeout = 60
            ' The caller's SqlParameter objects are attached directly to this command and supply
            ' the values for the placeholders named in the WHERE clause.
            objCommand.Parameters.AddRange(aspParams)

            Using daDataAdapter As New SqlDataAdapter(objCommand)

              Using dtPosSpecials As New clsDtPosSpecials

                daDataAdapter.Fill(dtPosSpecials)

                If dtPosSpecials.Rows.Count > 0 Then
                  drResult = dtPosSpecials.Rows(0)
                End If

              End Using

            End Using

          End Using

          objConnection.Close()

        End Using

      Catch tex As System.Threading.ThreadAbortException
        objTrace.Exception(tex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSpecials.GetDataRow: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
      End Try

      Return drResult
    End Using
  End Function

  Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosSpecials
    Using objTrace As TraceObject = New TraceObject()

      Dim drResult As clsDrPosSpecials = Nothing

      Try

        Dim strSQL As String
        Dim slParam As SqlParameter
        Dim slWhere As New List(Of String)

        strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
                 "FROM [PosSpecials]"

        For Each slParam In aspParams
          If Not slParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & slParam.ParameterName)
          Else
            ' The choice follows the run-time type of Value, not the parameter's declared
            ' SqlDbType.
            If TypeOf slParam.Value Is String Then
              slWhere.Add("[" & slParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & slParam.ParameterName)
            Else
              slWhere.Add("[" & slParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & slParam.ParameterName)
            End If
          End If
        Next

        If slWhere.Count > 0 Then
          strSQL += " WHERE " & Join(slWhere.ToArray, " AND ")
        End If

        Using objConnection As New SqlConnection(g_strConnectionString)

          objConnection.Open()

          Using objCommand As New SqlCommand(strSQL, objConnection)

            objCommand.CommandTimeout = 60
            objCommand.Parameters.AddRange(aspParams)

            Using daDataAdapter As New SqlDataAdapter(objCommand)

              Using dtPosSpecials As New clsDtPosSpecials

                daDataAdapter.Fill(dtPosSpecials)

                If dtPosSpecials.Rows.Count > 0 Then
                  drResult = dtPosSpecials.Rows(0)
                End If

              End Using

            End Using

          End Using

          objConnection.Close()

        End Using

      Catch tex As System.Threading.ThreadAbortException
        objTrace.Exception(tex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSpecials.GetDataRow: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
      End Try

      Return drResult
    End Using
  End Function

  ''' <summary>
  ''' Looks up a row by its SpecialID; Nothing means no row has that ID, and only the first is
  ''' returned if several match.
  ''' </summary>
  Friend Shared Function GetDataRow(ByVal guidSpecialID As Guid) As clsDrPosSpecials
    Using objTrace As TraceObject = New TraceObject()

      Dim drResult As clsDrPosSpecials = Nothing

      Try

        Dim strSQL As String
        strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
                 "FROM [PosSpecials] " & _
                 "WHERE [SpecialID] = @SpecialID"

        Using objConnection As New SqlConnection(g_strConnectionString)

          objConnection.Open()

          Using objCommand As New SqlCommand(strSQL, objConnection)

            objCommand.CommandTimeout = 60
            ' AddWithValue infers the SQL type from the Guid, so the value is sent as a
            ' uniqueidentifier.
            objCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)

            Using daDataAdapter As New SqlDataAdapter(objCommand)

              Using dtPosSpecials As New clsDtPosSpecials

                daDataAdapter.Fill(dtPosSpecials)

                If dtPosSpecials.Rows.Count > 0 Then
                  drResult = dtPosSpecials.Rows(0)
                End If

              End Using

            End Using

          End Using

          objConnection.Close()

        End Using

      Catch tex As System.Threading.ThreadAbortException
        objTrace.Exception(tex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSpecials.GetDataRow: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
      End Try

      Return drResult
    End Using
  End Function

  ''' <summary>
  ''' Returns a new typed table holding every row of PosSpecials; an empty table, not Nothing, means
  ''' there are no rows. The table is not disposed here and passes to the caller.
  ''' </summary>
  Friend Shared Function GetDataTable() As clsDtPosSpecials
    Using objTrace As TraceObject = New TraceObject()

      Dim dtResult As clsDtPosSpecials

      Try

        Dim strSQL As String
        strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
                 "FROM [PosSpecials]"

        Using objConnection As New SqlConnection(g_strConnectionString)

          objConnection.Open()

          Using objCommand As New SqlCommand(strSQL, objConnection)

            objCommand.CommandTimeout = 60

            Using daDataAdapter As New SqlDataAdapter(objCommand)

              ' Created inside the Try, so the Return below is reached only after a successful
              ' Fill; every failure path throws instead.
              dtResult = New clsDtPosSpecials

              daDataAdapter.Fill(dtResult)

            End Using

          End Using

          objConnection.Close()

        End Using

      Catch tex As System.Threading.ThreadAbortException
        objTrace.Exception(tex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
      End Try

      Return dtResult
    End Using
  End Function

  ''' <summary>
  ''' Returns all rows ordered by a validated ORDER BY string. ValidateOrderBy runs while the SQL is
  ''' built, before the connection opens, so a bad sort string fails without contacting the server,
  ''' and its ApplicationException is wrapped by the catch below.
  ''' </summary>
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosSpecials
    Using objTrace As TraceObject = New TraceObject()

      Dim dtResult As clsDtPosSpecials

      Try

        Dim strSQL As String
        strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
                 "FROM [PosSpecials] " & _
                 "ORDER BY " & ValidateOrderBy(strOrderBy)

        Using objConnection As New SqlConnection(g_strConnectionString)

          objConnection.Open()

          Using objCommand As New SqlCommand(strSQL, objConnection)

            objCommand.CommandTimeout = 60

            Using daDataAdapter As New SqlDataAdapter(objCommand)

              dtResult = New clsDtPosSpecials

              daDataAdapter.Fill(dtResult)

            End Using

          End Using

          objConnection.Close()

        End Using

      Catch tex As System.Threading.ThreadAbortException
        objTrace.Exception(tex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
      End Try

      Return dtResult
    End Using
  End Function

  ''' <summary>
  ''' Table counterpart of the equality GetDataRow overload: it builds the WHERE the same way but
  ''' returns every matching row.
  ''' </summary>
  Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecials
    Using objTrace As TraceObject = New TraceObject()

      Dim dtResult As clsDtPosSpecials

      Try

        Dim strSQL As String
        Dim slParam As SqlParameter
        Dim slWhere As New List(Of String)

        strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
                 "FROM [PosSpecials]"

        For Each slParam In aspParams
          If Not slParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & slParam.ParameterName)
          Else
            slWhere.Add("[" & slParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & slParam.ParameterName)
          End If
        Next

        If slWhere.Count > 0 Then
          strSQL += " WHERE " & Join(slWhere.ToArray, " AND ")
        End If

        Using objConnection As New SqlConnection(g_strConnectionString)

          objConnection.Open()

          Using objCommand As New SqlCommand(strSQL, objConnection)

            objCommand.CommandTimeout = 60
            objCommand.Parameters.AddRange(aspParams)

            Using daDataAdapter As New SqlDataAdapter(objCommand)

              dtResult = New clsDtPosSpecials

              daDataAdapter.Fill(dtResult)

            End Using

          End Using

          objConnection.Close()

        End Using

      Catch tex As System.Threading.ThreadAbortException
        objTrace.Exception(tex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
      End Try

      Return dtResult
    End Using
  End Function

  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecials
    Using objTrace As TraceObject = New TraceObject()

      Dim dtResult As clsDtPosSpecials

      Try

        Dim strSQL As String
        Dim slParam As SqlParameter
        Dim slWhere As New List(Of String)

        strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
                 "FROM [PosSpecials]"

        For Each slParam In aspParams
          If Not slParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & slParam.ParameterName)
          Else
            slWhere.Add("[" & slParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & slParam.ParameterName)
          End If
        Next

        If slWhere.Count > 0 Then
          strSQL += " WHERE " & Join(slWhere.ToArray, " AND ")
        End If

        ' Validated after the WHERE is built but still before the connection opens, so a bad sort
        ' string and a bad parameter name both fail before any SQL runs.
        strSQL += " ORDER BY " & ValidateOrderBy(strOrderBy)

        Using objConnection As New SqlConnection(g_strConnectionString)

          objConnection.Open()

          Using objCommand As New SqlCommand(strSQL, objConnection)

            objCommand.CommandTimeout = 60
            objCommand.Parameters.AddRange(aspParams)

            Using daDataAdapter As New SqlDataAdapter(objCommand)

              dtResult = New clsDtPosSpecials

              daDataAdapter.Fill(dtResult)

            End Using

          End Using

          objConnection.Close()

        End Using

      Catch tex As System.Threading.ThreadAbortException
        objTrace.Exception(tex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
      End Try

      Return dtResult
    End Using
  End Function

  ''' <summary>
  ''' Table counterpart of GetDataRowLike: strings compare with LIKE, other values with =, and all
  ''' matching rows are returned.
  ''' </summary>
  Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecials
    Using objTrace As TraceObject = New TraceObject()

      Dim dtResult As clsDtPosSpecials

      Try

        Dim strSQL As String
        Dim slParam As SqlParameter
        Dim slWhere As New List(Of String)

        strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
                 "FROM [PosSpecials]"

        For Each slParam In aspParams
          If Not slParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & slParam.ParameterName)
          Else
            If TypeOf slParam.Value Is String Then
              slWhere.Add("[" & slParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & slParam.ParameterName)
            Else
              slWhere.Add("[" & slParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & slParam.ParameterName)
            End If
          End If
        Next

        If slWhere.Count > 0 Then
          strSQL += " WHERE " & Join(slWhere.ToArray, " AND ")
        End If

        Using objConnection As New SqlConnection(g_strConnectionString)

          objConnection.Open()

          Using objCommand As New SqlCommand(strSQL, objConnection)

            objCommand.CommandTimeout = 60
            objCommand.Parameters.AddRange(aspParams)

            Using daDataAdapter As New SqlDataAdapter(objCommand)

              dtResult = New clsDtPosSpecials

              daDataAdapter.Fill(dtResult)

            End Using

          End Using

          objConnection.Close()

        End Using

      Catch tex As System.Threading.ThreadAbortException
        objTrace.Exception(tex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
      End Try

      Return dtResult
    End Using
  End Function

  ''' <summary>
  ''' Combines the LIKE-style filter with a validated ORDER BY; with no parameters it sorts the
  ''' whole table.
  ''' </summary>
  Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecials
    Using objTrace As TraceObject = New TraceObject()

      Dim dtResult As clsDtPosSpecials

      Try

        Dim strSQL As String
        Dim slParam As SqlParameter
        Dim slWhere As New List(Of String)

        strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
                 "FROM [PosSpecials]"

        For Each slParam In aspParams
          If Not slParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & slParam.ParameterName)
          Else
            If TypeOf slParam.Value Is String Then
              slWhere.Add("[" & slParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & slParam.ParameterName)
            Else
              slWhere.Add("[" & slParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & slParam.ParameterName)
            End If
          End If
        Next

        If slWhere.Count > 0 Then
          strSQL += " WHERE " & Join(slWhere.ToArray, " AND ")
        End If

        strSQL += " ORDER BY " & ValidateOrderBy(strOrderBy)

        Using objConnection As New SqlConnection(g_strConnectionString)

          objConnection.Open()

          Using objCommand As New SqlCommand(strSQL, objConnection)

            objCommand.CommandTimeout = 60
            objCommand.Parameters.AddRange(aspParams)

            Using daDataAdapter As New SqlDataAdapter(objCommand)

              dtResult = New clsDtPosSpecials

              daDataAdapter.Fill(dtResult)

            End Using

          End Using

          objConnection.Close()

        End Using

      Catch tex As System.Threading.ThreadAbortException
        objTrace.Exception(tex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
      End Try

      Return dtResult
    End Using
  End Function

  ''' <summary>
  ''' Returns the rows whose SpecialID equals the given Guid as a table; no match gives an empty
  ''' table.
  ''' </summary>
  Friend Shared Function GetDataTable(ByVal guidSpecialID As Guid) As clsDtPosSpecials
    Using objTrace As TraceObject = New TraceObject()

      Dim dtResult As clsDtPosSpecials

      Try

        Dim strSQL As String
        strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
                 "FROM [PosSpecials] " & _
                 "WHERE [SpecialID] = @SpecialID"

        Using objConnection As New SqlConnection(g_strConnectionString)

          objConnection.Open()

          Using objCommand As New SqlCommand(strSQL, objConnection)

            objCommand.CommandTimeout = 60
            objCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)

            Using daDataAdapter As New SqlDataAdapter(objCommand)

              dtResult = New clsDtPosSpecials

              daDataAdapter.Fill(dtResult)

            End Using

          End Using

          objConnection.Close()

        End Using

      Catch tex As System.Threading.ThreadAbortException
        objTrace.Exception(tex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
      End Try

      Return dtResult
    End Using
  End Function

  ''' <summary>
  ''' SpecialID filter with a validated sort; the ORDER BY follows the WHERE in the fixed SQL text.
  ''' </summary>
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidSpecialID As Guid) As clsDtPosSpecials
    Using objTrace As TraceObject = New TraceObject()

      Dim dtResult As clsDtPosSpecials

      Try

        Dim strSQL As String
        strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
                 "FROM [PosSpecials] " & _
                 "WHERE [SpecialID] = @SpecialID " & _
                 "ORDER BY " & ValidateOrderBy(strOrderBy)

        Using objConnection As New SqlConnection(g_strConnectionString)

          objConnection.Open()

          Using objCommand As New SqlCommand(strSQL, objConnection)

            objCommand.CommandTimeout = 60
            objCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)

            Using daDataAdapter As New SqlDataAdapter(objCommand)

              dtResult = New clsDtPosSpecials

              daDataAdapter.Fill(dtResult)

            End Using

          End Using

          objConnection.Close()

        End Using

      Catch tex As System.Threading.ThreadAbortException
        objTrace.Exception(tex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
      End Try

      Return dtResult
    End Using
  End Function

  ''' <summary>
  ''' Fills a new typed data set with every row; the rows go into the data set's table named
  ''' PosSpecials.
  ''' </summary>
  Friend Shared Function GetDataSet() As clsDsPosSpecials
    Using objTrace As TraceObject = New TraceObject()
      Dim dsResult As clsDsPosSpecials

      Try

        Dim strSQL As String
        strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
                 "FROM [PosSpecials]"

        Using objConnection As New SqlConnection(g_strConnectionString)

          objConnection.Open()

          Using objCommand As New SqlCommand(strSQL, objConnection)

            objCommand.CommandTimeout = 60

            Using daDataAdapter As New SqlDataAdapter(objCommand)

              dsResult = New clsDsPosSpecials
              ' The name passed to Fill decides where the rows land: the adapter fills an existing
              ' table with that name, or adds one if none exists.
              daDataAdapter.Fill(dsResult, "PosSpecials")

            End Using

          End Using

          objConnection.Close()

        End Using

      Catch tex As System.Threading.ThreadAbortException
        objTrace.Exception(tex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
      End Try

      Return dsResult
    End Using
  End Function

  ''' <summary>
  ''' Sorted data set variant; validation and error wrapping behave as in GetDataTableSort.
  ''' </summary>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPosSpecials
    Using objTrace As TraceObject = New TraceObject()

      Dim dsResult As clsDsPosSpecials

      Try

        Dim strSQL As String
        strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
                 "FROM [PosSpecials] " & _
                 "ORDER BY " & ValidateOrderBy(strOrderBy)

        Using objConnection As New SqlConnection(g_strConnectionString)

          objConnection.Open()

          Using objCommand As New SqlCommand(strSQL, objConnection)

            objCommand.CommandTimeout = 60

            Using daDataAdapter As New SqlDataAdapter(objCommand)

              dsResult = New clsDsPosSpecials
              daDataAdapter.Fill(dsResult, "PosSpecials")

            End Using

          End Using

          objConnection.Close()

        End Using

      Catch tex As System.Threading.ThreadAbortException
        objTrace.Exception(tex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
      End Try

      Return dsResult
    End Using
  End Function

#End Region

End Class
