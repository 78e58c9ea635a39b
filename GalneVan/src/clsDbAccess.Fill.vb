' Loads rows of the [Access] table (columns fldAccessID, fldAccessDescription, fldAccessActive)
' into a DataTable named "Access" inside a caller-supplied DataSet. The overloads differ in three
' ways: how rows are filtered (none, equality on named parameters, LIKE for string values, or a
' single fldAccessID), whether a caller-supplied ORDER BY is added, and whether the method opens
' its own connection from g_strConnectionString or uses the caller's connection and, optionally,
' transaction. Every sort string passes through AccessOrderByClause before it reaches the SQL
' text. Every failure is traced through a TraceObject and then rethrown.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbAccess

  ''' <summary>
  ''' Fills with every row of the table, ordered by strOrderBy, on a connection this method opens
  ''' and disposes itself.
  ''' </summary>
  Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String)

    ' The trace object lives for the whole call, so both catch blocks can report to it before the
    ' exception leaves the method.
    Using oTrace As New TraceObject()

      Try
        Dim strSQL As String

        ' The sort string is never appended raw. AccessOrderByClause rebuilds it from known column
        ' names, or throws before any connection is opened.
        strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] ORDER BY " & AccessOrderByClause(strOrderBy)

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As New SqlCommand(strSQL, scConnection)
            ' Sixty seconds, in place of the SqlCommand default of thirty.
            scCommand.CommandTimeout = 60

            Using staAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)

              ' If the DataSet has no "Access" table, the adapter creates one; if it does, the
              ' rows are added to it. Callers that want a fresh result must clear the table first.
              staAdapter.Fill(dsDataSet, "Access")
            End Using
          End Using

          ' The End Using that follows would also close the connection, so a failure before this
          ' line still releases it.
          scConnection.Close()
        End Using
      Catch e As Threading.ThreadAbortException
        ' A thread abort is traced and then rethrown unchanged, so it is not hidden inside an
        ' ApplicationException. The runtime would raise it again at the end of the catch anyway.
        oTrace.Exception(e)
        Throw
      Catch e As Exception
        oTrace.Exception(e)
        ' Every other failure is wrapped, with the original as InnerException. Validation errors
        ' thrown inside the Try are wrapped too, such as a parameter name without '@' or a bad
        ' sort expression. The "clsDbAccess.Fill" prefix is the same in every overload, so the
        ' message does not tell which overload failed.
        Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & e.Message(), e)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Filters by equality on each supplied parameter, joined with AND. With no parameters, the WHERE
  ''' clause is left out and every row is returned.
  ''' </summary>
  Friend Shared Sub Fill(dsDataSet As DataSet, ParamArray aspParams() As SqlParameter)

    Using oTrace As New TraceObject()

      Try
        Dim strSQL As String
        Dim spParameter As SqlParameter
        Dim lstParamNames As New List(Of String)

        strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"

        For Each spParameter In aspParams
          ' The parameter name does two jobs. It is the placeholder in the SQL, and, once its '@'
          ' is stripped, it is the column name. A name without the prefix is rejected before any
          ' SQL is built.
          If Not spParameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
          Else
            ' For example, a parameter named "@fldAccessActive" gives "[fldAccessActive] =
            ' @fldAccessActive". Trim removes '@' from both ends, so "@fldAccessID@" would also
            ' yield "[fldAccessID]".
            lstParamNames.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
          End If
        Next

        If lstParamNames.Count > 0 Then
          ' Two parameters, @fldAccessActive and @fldAccessID, give "WHERE [fldAccessActive] =
          ' @fldAccessActive AND [fldAccessID] = @fldAccessID", in the order they were passed.
          strSQL = strSQL & " WHERE " & Join(lstParamNames.ToArray, " AND ")
        End If

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 60
            ' The caller's own SqlParameter objects are attached to this command, so their values
            ' and types are sent exactly as the caller set them.
            scCommand.Parameters.AddRange(aspParams)

            Using staAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)

              staAdapter.Fill(dsDataSet, "Access")
            End Using
          End Using

          scConnection.Close()
        End Using
      Catch e As Threading.ThreadAbortException
        oTrace.Exception(e)
        Throw
      Catch e As Exception
        oTrace.Exception(e)
        Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & e.Message(), e)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Same equality filter as the ParamArray Fill, with an ORDER BY added after the WHERE clause.
  ''' </summary>
  Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams() As SqlParameter)

    Using oTrace As New TraceObject()

      Try
        Dim strSQL As String
        Dim spParameter As SqlParameter
        Dim lstParamNames As New List(Of String)

        strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"

        For Each spParameter In aspParams
          If Not spParameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
          Else
            lstParamNames.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
          End If
        Next

        If lstParamNames.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(lstParamNames.ToArray, " AND ")
        End If
        ' ORDER BY must follow WHERE in the SQL text, so it is appended only after the filter has
        ' been built.
        strSQL = strSQL & " ORDER BY " & AccessOrderByClause(strOrderBy)

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 60
            scCommand.Parameters.AddRange(aspParams)

            Using staAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)

              staAdapter.Fill(dsDataSet, "Access")
            End Using
          End Using

          scConnection.Close()
        End Using
      Catch e As Threading.ThreadAbortException
        oTrace.Exception(e)
        Throw
      Catch e As Exception
        oTrace.Exception(e)
        Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & e.Message(), e)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Like the ParamArray Fill, except that a parameter whose Value is a String is matched with
  ''' LIKE. The caller's value therefore carries any wildcards, for example "Adm%".
  ''' </summary>
  Friend Shared Sub FillLike(dsDataSet As DataSet, ParamArray aspParams() As SqlParameter)

    Using oTrace As New TraceObject()

      Try
        Dim strSQL As String
        Dim spParameter As SqlParameter
        Dim lstParamNames As New List(Of String)

        strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"

        For Each spParameter In aspParams
          If Not spParameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
          ElseIf TypeOf spParameter.Value Is String Then
            ' The operator depends on the runtime type of the value and not on the parameter's
            ' SqlDbType. A Boolean or numeric value, or DBNull, falls through to "=".
            lstParamNames.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
          Else
            lstParamNames.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
          End If
        Next

        If lstParamNames.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(lstParamNames.ToArray, " AND ")
        End If

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 60
            scCommand.Parameters.AddRange(aspParams)

            Using staAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)

              staAdapter.Fill(dsDataSet, "Access")
            End Using
          End Using

          scConnection.Close()
        End Using
      Catch e As Threading.ThreadAbortException
        oTrace.Exception(e)
        Throw
      Catch e As Exception
        oTrace.Exception(e)
        Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & e.Message(), e)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Combines the LIKE/equality filter of FillLike with a validated ORDER BY on a connection this
  ''' method opens itself.
  ''' </summary>
  Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams() As SqlParameter)

    Using oTrace As New TraceObject()

      Try
        Dim strSQL As String
        Dim spParameter As SqlParameter
        Dim lstParamNames As New List(Of String)

        strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"

        For Each spParameter In aspParams
          If Not spParameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
          ElseIf TypeOf spParameter.Value Is String Then
            lstParamNames.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
          Else
            lstParamNames.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
          End If
        Next

        If lstParamNames.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(lstParamNames.ToArray, " AND ")
        End If
        strSQL = strSQL & " ORDER BY " & AccessOrderByClause(strOrderBy)

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 60
            scCommand.Parameters.AddRange(aspParams)

            Using staAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)

              staAdapter.Fill(dsDataSet, "Access")
            End Using
          End Using

          scConnection.Close()
        End Using
      Catch e As Threading.ThreadAbortException
        oTrace.Exception(e)
        Throw
      Catch e As Exception
        oTrace.Exception(e)
        Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & e.Message(), e)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Fetches the row or rows whose fldAccessID equals the given value. If none match, the table
  ''' receives no rows, and no error is raised.
  ''' </summary>
  Friend Shared Sub Fill(dsDataSet As DataSet, lngfldAccessID As Long)

    Using oTrace As New TraceObject()

      Try
        Dim strSQL As String

        strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] WHERE [fldAccessID] = @fldAccessID"

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 60

            ' AddWithValue infers the SQL type from the Long argument, so the value is sent as a
            ' bigint parameter.
            scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

            Using staAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)

              staAdapter.Fill(dsDataSet, "Access")
            End Using
          End Using

          scConnection.Close()
        End Using
      Catch e As Threading.ThreadAbortException
        oTrace.Exception(e)
        Throw
      Catch e As Exception
        oTrace.Exception(e)
        Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & e.Message(), e)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Single-ID lookup with an ORDER BY. It only affects the result if fldAccessID matches more than
  ''' one row.
  ''' </summary>
  Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, lngfldAccessID As Long)

    Using oTrace As New TraceObject()

      Try
        Dim strSQL As String

        ' The WHERE clause is fixed here, so the sort clause can be appended straight after it.
        strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] WHERE [fldAccessID] = @fldAccessID ORDER BY " & AccessOrderByClause(strOrderBy)

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 60

            scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

            Using staAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)

              staAdapter.Fill(dsDataSet, "Access")
            End Using
          End Using

          scConnection.Close()
        End Using
      Catch e As Threading.ThreadAbortException
        oTrace.Exception(e)
        Throw
      Catch e As Exception
        oTrace.Exception(e)
        Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & e.Message(), e)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Uses a connection owned by the caller, who must dispose it; this method never opens or closes
  ''' it. SqlDataAdapter.Fill opens a closed connection itself and returns it to the closed state
  ''' afterwards.
  ''' </summary>
  Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection)

    Using oTrace As New TraceObject()

      Try
        Dim strSQL As String

        strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"

        ' No transaction is set on this command. If the caller's connection has a pending local
        ' transaction, SqlCommand will refuse to execute. The SqlTransaction overloads cover that
        ' case.
        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 60

          Using staAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)

            staAdapter.Fill(dsDataSet, "Access")
          End Using
        End Using

      Catch e As Threading.ThreadAbortException
        oTrace.Exception(e)
        Throw
      Catch e As Exception
        oTrace.Exception(e)
        Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & e.Message(), e)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Sorted full-table read on the caller's connection. The caller's connection is left in the
  ''' state it was in, as in the other connection overloads.
  ''' </summary>
  Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection)

    Using oTrace As New TraceObject()

      Try
        Dim strSQL As String

        strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] ORDER BY " & AccessOrderByClause(strOrderBy)

        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 60

          Using staAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)

            staAdapter.Fill(dsDataSet, "Access")
          End Using
        End Using

      Catch e As Threading.ThreadAbortException
        oTrace.Exception(e)
        Throw
      Catch e As Exception
        oTrace.Exception(e)
        Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & e.Message(), e)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Equality-filtered read on the caller's connection. It builds the same WHERE clause as the
  ''' self-connecting ParamArray Fill.
  ''' </summary>
  Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

    Using oTrace As New TraceObject()

      Try
        Dim strSQL As String
        Dim spParameter As SqlParameter
        Dim lstParamNames As New List(Of String)

        strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"

        For Each spParameter In aspParams
          If Not spParameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
          Else
            lstParamNames.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
          End If
        Next

        If lstParamNames.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(lstParamNames.ToArray, " AND ")
        End If

        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 60
          ' The parameters are added only after the SQL text has been built and checked, so a bad
          ' name aborts the call before anything is bound.
          scCommand.Parameters.AddRange(aspParams)

          Using staAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)

            staAdapter.Fill(dsDataSet, "Access")
          End Using
        End Using


      Catch e As Threading.ThreadAbortException
        oTrace.Exception(e)
        Throw
      Catch e As Exception
        oTrace.Exception(e)
        Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & e.Message(), e)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Equality filter plus validated ORDER BY, executed on the caller's connection.
  ''' </summary>
  Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

    Using oTrace As New TraceObject()

      Try
        Dim strSQL As String
        Dim spParameter As SqlParameter
        Dim lstParamNames As New List(Of String)

        strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"

        For Each spParameter In aspParams
          If Not spParameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
          Else
            lstParamNames.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
          End If
        Next

        If lstParamNames.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(lstParamNames.ToArray, " AND ")
        End If
        strSQL = strSQL & " ORDER BY " & AccessOrderByClause(strOrderBy)

        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)

          Using staAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)

            staAdapter.Fill(dsDataSet, "Access")
          End Using
        End Using


      Catch e As Threading.ThreadAbortException
        oTrace.Exception(e)
        Throw
      Catch e As Exception
        oTrace.Exception(e)
        Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & e.Message(), e)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' LIKE-for-strings filter on the caller's connection. String values go through LIKE and all
  ''' other values through "=".
  ''' </summary>
  Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

    Using oTrace As New TraceObject()

      Try
        Dim strSQL As String
        Dim spParameter As SqlParameter
        Dim lstParamNames As New List(Of String)

        strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"

        For Each spParameter In aspParams
          If Not spParameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
          ElseIf TypeOf spParameter.Value Is String Then
            lstParamNames.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
          Else
            lstParamNames.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
          End If
        Next

        If lstParamNames.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(lstParamNames.ToArray, " AND ")
        End If

        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)

          Using staAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)

            staAdapter.Fill(dsDataSet, "Access")
          End Using
        End Using


      Catch e As Threading.ThreadAbortException
        oTrace.Exception(e)
        Throw
      Catch e As Exception
        oTrace.Exception(e)
        Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & e.Message(), e)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' LIKE-for-strings filter with a validated sort, executed on the caller's connection without
  ''' opening or closing it.
  ''' </summary>
  Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

    Using oTrace As New TraceObject()

      Try
        Dim strSQL As String
        Dim spParameter As SqlParameter
        Dim lstParamNames As New List(Of String)

        strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"

        For Each spParameter In aspParams
          If Not spParameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
          ElseIf TypeOf spParameter.Value Is String Then
            lstParamNames.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
          Else
            lstParamNames.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
          End If
        Next

        If lstParamNames.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(lstParamNames.ToArray, " AND ")
        End If
        strSQL = strSQL & " ORDER BY " & AccessOrderByClause(strOrderBy)

        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)

          Using staAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)

            staAdapter.Fill(dsDataSet, "Access")
          End Using
        End Using


      Catch e As Threading.ThreadAbortException
        oTrace.Exception(e)
        Throw
      Catch e As Exception
        oTrace.Exception(e)
        Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & e.Message(), e)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Single-ID lookup on the caller's connection, sending the Long as a bigint parameter like its
  ''' self-connecting counterpart.
  ''' </summary>
  Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, lngfldAccessID As Long)

    Using oTrace As New TraceObject()

      Try
        Dim strSQL As String

        strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] WHERE [fldAccessID] = @fldAccessID"

        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 60

          scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

          Using staAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)

            staAdapter.Fill(dsDataSet, "Access")
          End Using
        End Using


      Catch e As Threading.ThreadAbortException
        oTrace.Exception(e)
        Throw
      Catch e As Exception
        oTrace.Exception(e)
        Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & e.Message(), e)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Single-ID lookup with ORDER BY on the caller's connection.
  ''' </summary>
  Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, lngfldAccessID As Long)

    Using oTrace As New TraceObject()

      Try
        Dim strSQL As String

        strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] WHERE [fldAccessID] = @fldAccessID ORDER BY " & AccessOrderByClause(strOrderBy)

        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 60

          scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

          Using staAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)

            staAdapter.Fill(dsDataSet, "Access")
          End Using
        End Using


      Catch e As Threading.ThreadAbortException
        oTrace.Exception(e)
        Throw
      Catch e As Exception
        oTrace.Exception(e)
        Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & e.Message(), e)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Reads every row on the caller's connection inside the caller's transaction. The read therefore
  ''' sees that transaction's uncommitted changes, and the command is allowed to run while the
  ''' transaction is pending.
  ''' </summary>
  Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction)

    Using oTrace As New TraceObject()

      Try
        Dim strSQL As String

        strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"

        ' Passing the transaction here enlists the command. Committing or rolling back stays with
        ' the caller.
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 60

          Using staAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)

            staAdapter.Fill(dsDataSet, "Access")
          End Using
        End Using

      Catch e As Threading.ThreadAbortException
        oTrace.Exception(e)
        Throw
      Catch e As Exception
        oTrace.Exception(e)
        Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & e.Message(), e)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Sorted full-table read enlisted in the caller's transaction. The order is validated the same
  ''' way as in every other overload.
  ''' </summary>
  Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction)

    Using oTrace As New TraceObject()

      Try
        Dim strSQL As String

        strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] ORDER BY " & AccessOrderByClause(strOrderBy)

        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 60

          Using staAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)

            staAdapter.Fill(dsDataSet, "Access")
          End Using
        End Using

      Catch e As Threading.ThreadAbortException
        oTrace.Exception(e)
        Throw
      Catch e As Exception
        oTrace.Exception(e)
        Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & e.Message(), e)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Turns a free-form sort string into an ORDER BY list built only from the three known column
  ''' names, with ASC or DESC at most. For example, "access.FLDACCESSDESCRIPTION desc,
  ''' [fldAccessID]" becomes "[fldAccessDescription] DESC, [fldAccessID]". A Nothing argument fails
  ''' on Split with a NullReferenceException.
  ''' </summary>
  Private Shared Function AccessOrderByClause(strOrderBy As String) As String
    ' This is the whitelist. Only these names can reach the SQL, and they are emitted in this
    ' exact casing whatever the caller typed.
    Dim astrColumns() As String = {"fldAccessID", "fldAccessDescription", "fldAccessActive"}
    Dim lstTerms As New List(Of String)

    ' Each comma-separated term is checked on its own. An empty input or a trailing comma produces
    ' an empty term, which fails the length check below.
    For Each strTerm As String In strOrderBy.Split(","c)
      Dim astrParts() As String = strTerm.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
      ' A term must be a column alone, or a column and a direction. "fldAccessID DESC NULLS" has
      ' three parts and is rejected. So is a column name containing a space.
      If astrParts.Length < 1 OrElse astrParts.Length > 2 Then
        Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
      End If

      Dim strColumn As String = astrParts(0)
      ' Strips an optional table qualifier, bracketed (9 characters) or plain (7 characters).
      ' "[Access].[fldAccessID]" becomes "[fldAccessID]".
      If strColumn.StartsWith("[Access].", StringComparison.OrdinalIgnoreCase) Then
        strColumn = strColumn.Substring(9)
      ElseIf strColumn.StartsWith("Access.", StringComparison.OrdinalIgnoreCase) Then
        strColumn = strColumn.Substring(7)
      End If
      ' Then strips one pair of surrounding brackets, so "[fldAccessID]" and "fldAccessID" compare
      ' the same. The length check keeps a lone "[" from being taken as a bracketed name.
      If strColumn.Length >= 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then
        strColumn = strColumn.Substring(1, strColumn.Length - 2)
      End If

      Dim strName As String = strColumn
      ' Case-insensitive lookup. The matched whitelist entry, not the caller's text, is what goes
      ' into the output.
      Dim strMatch As String = Array.Find(astrColumns, Function(s) String.Equals(s, strName, StringComparison.OrdinalIgnoreCase))
      If strMatch Is Nothing Then
        ' The message shows the term as the caller wrote it, qualifier and brackets included,
        ' which makes the bad input easier to find.
        Throw New ArgumentException("Invalid sort column: " & astrParts(0))
      End If

      ' With no direction given, nothing is appended, and the database applies its default
      ' ascending order.
      Dim strDirection As String = ""
      If astrParts.Length = 2 Then
        ' "asc" or "Desc" are accepted and rewritten in upper case. Any other word is rejected
        ' rather than passed through.
        If String.Equals(astrParts(1), "ASC", StringComparison.OrdinalIgnoreCase) Then
          strDirection = " ASC"
        ElseIf String.Equals(astrParts(1), "DESC", StringComparison.OrdinalIgnoreCase) Then
          strDirection = " DESC"
        Else
          Throw New ArgumentException("Invalid sort direction: " & astrParts(1))
        End If
      End If

      ' Brackets are always added back around the canonical name, so the output is the same
      ' whether the input was bracketed or not.
      lstTerms.Add("[" & strMatch & "]" & strDirection)
    Next

    ' Terms keep the caller's order, so the first term is the primary sort key. "fldAccessActive
    ' DESC,fldAccessID" gives "[fldAccessActive] DESC, [fldAccessID]".
    Return Join(lstTerms.ToArray, ", ")
  End Function

End Class
