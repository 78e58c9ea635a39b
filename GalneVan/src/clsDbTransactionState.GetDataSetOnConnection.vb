' Reads rows of the TransactionState table through ADO.NET and returns them as the typed dataset
' clsDsTransactionState, the typed table clsDtTransactionState or a single clsDrTransactionState
' row. Every query selects the same three columns and filters in one of two ways: a Long key bound
' to @fldTransactionStateID, or caller-supplied SqlParameters whose names, minus '@', become
' column names in an AND-joined WHERE clause. The Like variants switch string-valued parameters to
' LIKE. The Sort variants append caller ORDER BY text only after CheckOrderBy5 accepts it.
' GetDataRow and GetDataTable run inside a caller's SqlTransaction; the dataset and record methods
' take none, and each query method reports failures to a modPerformance.TraceObject before
' rethrowing.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTransactionState

  ' ******************************************************************************
  ' Rejects ORDER BY text that could end the statement or open a comment or string.
  ' ******************************************************************************
  Private Shared Sub CheckOrderBy5(ByVal strOrderBy As String)
    ' A Nothing order skips the check, and the Sort methods then emit ORDER BY (SELECT NULL). Any
    ' other text, empty included, must match g_strOrderByListPattern or the call stops here before
    ' any SQL is assembled.
    If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
      ' Every caller invokes this inside its Try block, so this exception is caught there and
      ' rethrown as the inner exception of that method's own ApplicationException, with this
      ' message repeated in the outer text.
      Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
    End If
  End Sub

  ' ******************************************************************************
  ' Returns a dataset containing all records in the TransactionState table, in their default order.
  ' ******************************************************************************
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsTransactionState
    ' The tracer's scope covers the whole method, so both Catch blocks can report to it before
    ' rethrowing.
    Using otracer As New modPerformance.TraceObject
      Try
        Dim spParam As SqlParameter
        Dim lstrClauses As New List(Of String)
        Dim strSql As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
         " FROM [TransactionState]"
        ' Each parameter name doubles as the column name. For example, @fldTransactionStateActive
        ' becomes the clause [fldTransactionStateActive] = @fldTransactionStateActive. Trim drops
        ' '@' from both ends, so the bracketed part is the name without its marker.
        For Each spParam In aspParams
          ' The marker is required because the right-hand side of the clause is the raw name. A
          ' parameter named fldTransactionStateActive would yield [fldTransactionStateActive] =
          ' fldTransactionStateActive, comparing the column to itself instead of binding the
          ' value.
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          Else
            lstrClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        ' With an empty ParamArray no WHERE is added and the whole table comes back. Two
        ' parameters @a and @b give WHERE [a] = @a AND [b] = @b.
        If lstrClauses.Count > 0 Then
          strSql &= (" WHERE " & Join(lstrClauses.ToArray, " AND "))
        End If
        ' No transaction is attached here. On a connection with a pending local transaction,
        ' SqlClient refuses to execute the command with an InvalidOperationException, so such
        ' callers need GetDataRow or GetDataTable, which take the transaction.
        Using scCommand As New SqlCommand(strSql, scConnection)
          ' Sixty seconds, double the SqlCommand default of thirty.
          scCommand.CommandTimeout = 60
          ' AddRange puts the caller's own SqlParameter instances into this command's collection.
          ' ADO.NET will not add a parameter already held by another collection, so the same
          ' instances cannot be passed to a later call.
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlDataAdapter(scCommand)
            Dim ods As New clsDsTransactionState
            ' Fill opens a closed connection and closes it again afterwards, leaving an already
            ' open one open. Rows land in the dataset table named TransactionState, which is empty
            ' when nothing matches.
            sdaAdapter.Fill(ods, "TransactionState")
            Return ods
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        ' ThreadAbortException is only traced and rethrown unchanged, so the abort is not
        ' disguised as a data error. The runtime would re-raise it at the end of the Catch
        ' regardless.
        otracer.Exception(ex)
        Throw
      Catch ex As Exception
        otracer.Exception(ex)
        ' Every other failure, including a bad parameter name or a rejected ORDER BY, is wrapped
        ' with the original kept as InnerException so its stack trace survives.
        Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Same as the parameterised GetDataSet, with strOrderBy appended as the ORDER BY clause after it
  ''' passes CheckOrderBy5.
  ''' </summary>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsTransactionState
    Using otracer As New modPerformance.TraceObject
      Try
        ' Validation runs first, so bad order text fails before any command is built.
        CheckOrderBy5(strOrderBy)
        Dim spParam As SqlParameter
        Dim lstrClauses As New List(Of String)
        Dim strSql As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
         " FROM [TransactionState]"
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          Else
            lstrClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        If lstrClauses.Count > 0 Then
          strSql &= (" WHERE " & Join(lstrClauses.ToArray, " AND "))
        End If
        ' The order text is appended verbatim after the WHERE clause. For example,
        ' "fldTransactionStateDescription DESC" yields ... ORDER BY fldTransactionStateDescription
        ' DESC. A Nothing or empty value yields ORDER BY (SELECT NULL), which keeps the statement
        ' complete without imposing any order.
        strSql &= (" ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy))
        Using scCommand As New SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlDataAdapter(scCommand)
            Dim ods As New clsDsTransactionState
            sdaAdapter.Fill(ods, "TransactionState")
            Return ods
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        otracer.Exception(ex)
        Throw
      Catch ex As Exception
        otracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Same as the parameterised GetDataSet, except that string-valued parameters are compared with
  ''' LIKE, so % and _ in their values act as wildcards.
  ''' </summary>
  Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsTransactionState
    Using otracer As New modPerformance.TraceObject
      Try
        Dim spParam As SqlParameter
        Dim lstrClauses As New List(Of String)
        Dim strSql As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
         " FROM [TransactionState]"
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ElseIf TypeOf spParam.Value Is String Then
            ' The branch depends on the runtime Value, not on DbType. A Value of "Clos%" gives
            ' [fldTransactionStateDescription] LIKE @fldTransactionStateDescription, while a Long
            ' or DBNull value falls through to the = branch.
            lstrClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            lstrClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        If lstrClauses.Count > 0 Then
          strSql &= (" WHERE " & Join(lstrClauses.ToArray, " AND "))
        End If
        Using scCommand As New SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlDataAdapter(scCommand)
            Dim ods As New clsDsTransactionState
            sdaAdapter.Fill(ods, "TransactionState")
            Return ods
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        otracer.Exception(ex)
        Throw
      Catch ex As Exception
        otracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Combines GetDataSetLike's LIKE matching with GetDataSetSort's validated ORDER BY.
  ''' </summary>
  Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsTransactionState
    Using otracer As New modPerformance.TraceObject
      Try
        ' As in GetDataSetSort, the order text is checked before the WHERE clause is assembled.
        CheckOrderBy5(strOrderBy)
        Dim spParam As SqlParameter
        Dim lstrClauses As New List(Of String)
        Dim strSql As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
         " FROM [TransactionState]"
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ElseIf TypeOf spParam.Value Is String Then
            lstrClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            lstrClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        If lstrClauses.Count > 0 Then
          strSql &= (" WHERE " & Join(lstrClauses.ToArray, " AND "))
        End If
        ' The ORDER BY follows the LIKE and = clauses, with (SELECT NULL) standing in when no
        ' order is given.
        strSql &= (" ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy))
        Using scCommand As New SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlDataAdapter(scCommand)
            Dim ods As New clsDsTransactionState
            sdaAdapter.Fill(ods, "TransactionState")
            Return ods
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        otracer.Exception(ex)
        Throw
      Catch ex As Exception
        otracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ' ******************************************************************************
  ' Returns a dataset containing the records corresponding to the primary key.
  ' ******************************************************************************
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal lngfldTransactionStateID As Long) As clsDsTransactionState
    Using otracer As New modPerformance.TraceObject
      Try
        ' The key travels as a parameter, so no caller text is concatenated into this statement.
        Dim strSql As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
         " FROM [TransactionState]" & _
           " WHERE [fldTransactionStateID] = @fldTransactionStateID"
        Using scCommand As New SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          ' AddWithValue infers SqlDbType.BigInt from the Long argument.
          scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

          Using sdaAdapter As New SqlDataAdapter(scCommand)
            Dim ods As New clsDsTransactionState
            ' When no row carries the given id, the dataset comes back with an empty
            ' TransactionState table rather than Nothing.
            sdaAdapter.Fill(ods, "TransactionState")
            Return ods
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        otracer.Exception(ex)
        Throw
      Catch ex As Exception
        otracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Key lookup with caller ordering; only strOrderBy is spliced into the SQL, and the key is still
  ''' bound as a parameter.
  ''' </summary>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldTransactionStateID As Long) As clsDsTransactionState
    Using otracer As New modPerformance.TraceObject
      Try
        CheckOrderBy5(strOrderBy)
        ' The ORDER BY is appended after the key filter, and (SELECT NULL) is used when no order
        ' text is given.
        Dim strSql As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
         " FROM [TransactionState]" & _
           " WHERE [fldTransactionStateID] = @fldTransactionStateID" & _
           " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using scCommand As New SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

          Using sdaAdapter As New SqlDataAdapter(scCommand)
            Dim ods As New clsDsTransactionState
            sdaAdapter.Fill(ods, "TransactionState")
            Return ods
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        otracer.Exception(ex)
        Throw
      Catch ex As Exception
        otracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Runs the same query and returns the same kind of dataset as GetDataSet with a Long key; only
  ''' the error message prefix differs.
  ''' </summary>
  Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal lngfldTransactionStateID As Long) As clsDsTransactionState
    Using otracer As New modPerformance.TraceObject
      Try
        Dim strSQL As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
         " FROM [TransactionState]" & _
           " WHERE [fldTransactionStateID] = @fldTransactionStateID"
        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

          Using sdaAdapter As New SqlDataAdapter(scCommand)
            Dim dsDataset As New clsDsTransactionState
            sdaAdapter.Fill(dsDataset, "TransactionState")
            Return dsDataset
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        otracer.Exception(ex)
        Throw
      Catch ex As Exception
        otracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.GetRecord: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Builds the same AND-joined equality filter as the parameterised GetDataSet; an empty
  ''' ParamArray returns every row.
  ''' </summary>
  Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsTransactionState
    Using otracer As New modPerformance.TraceObject
      Try
        Dim spParam As SqlParameter
        Dim lstrClauses As New List(Of String)

        Dim strSelect As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
         " FROM [TransactionState]"

        ' Parameter names map to columns exactly as in GetDataSet, and a name without a leading
        ' '@' is rejected.
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          Else
            lstrClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next

        If lstrClauses.Count > 0 Then
          strSelect &= " WHERE " & Join(lstrClauses.ToArray, " AND ")
        End If


        Using scCommand As New SqlCommand(strSelect, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlDataAdapter(scCommand)
            Dim dsDataset As New clsDsTransactionState
            sdaAdapter.Fill(dsDataset, "TransactionState")
            Return dsDataset
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        otracer.Exception(ex)
        Throw
      Catch ex As Exception
        otracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.GetRecord: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Record lookup with the same LIKE rule for string values as GetDataSetLike.
  ''' </summary>
  Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsTransactionState
    Using otracer As New modPerformance.TraceObject
      Try
        Dim spParam As SqlParameter
        Dim lstrClauses As New List(Of String)

        Dim strSelect As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
         " FROM [TransactionState]"

        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ElseIf TypeOf spParam.Value Is String Then
            lstrClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            lstrClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next

        If lstrClauses.Count > 0 Then
          strSelect &= " WHERE " & Join(lstrClauses.ToArray, " AND ")
        End If


        Using scCommand As New SqlCommand(strSelect, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlDataAdapter(scCommand)
            Dim dsDataset As New clsDsTransactionState
            sdaAdapter.Fill(dsDataset, "TransactionState")
            Return dsDataset
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        otracer.Exception(ex)
        Throw
      Catch ex As Exception
        otracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.GetRecord: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Function


  ''' <summary>
  ''' Runs the unfiltered query inside the given transaction and returns only the first row, or
  ''' Nothing for an empty table. No ORDER BY is sent, so which row is first is left to the server.
  ''' </summary>
  Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbTransactionState.clsDrTransactionState
    Using otracer As New modPerformance.TraceObject
      ' Declared outside the Try so the Return after End Try can see it; it stays Nothing when no
      ' row is read.
      Dim ovResult As clsDbTransactionState.clsDrTransactionState = Nothing
      Try
        Dim strSql As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
         " FROM [TransactionState]"
        ' SqlClient expects stTransaction to be Nothing or a transaction of scConnection;
        ' otherwise execution fails with InvalidOperationException, which is wrapped below.
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
          scCommand.CommandTimeout = 60

          Using sdaAdapter As New SqlDataAdapter(scCommand)
            ' Fills a typed table directly, with no dataset around it, because only one row is
            ' wanted.
            Using objDt As New clsDbTransactionState.clsDtTransactionState
              sdaAdapter.Fill(objDt)
              ' Any rows after the first are discarded with the table.
              If objDt.Rows.Count > 0 Then
                ovResult = objDt.Rows(0)
              End If
            End Using
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        otracer.Exception(ex)
        Throw
      Catch ex As Exception
        otracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.GetDataRow: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
      End Try
      Return ovResult
    End Using
  End Function

  ''' <summary>
  ''' Filtered single-row read: the ParamArray becomes an AND-joined equality WHERE clause, as in
  ''' GetDataSet, but the command runs inside stTransaction.
  ''' </summary>
  Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbTransactionState.clsDrTransactionState
    Using otracer As New modPerformance.TraceObject
      Dim ovResult As clsDbTransactionState.clsDrTransactionState = Nothing
      Try
        Dim spParam As SqlParameter
        Dim lstrClauses As New List(Of String)

        Dim strSql As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
         " FROM [TransactionState]"

        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          Else
            lstrClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next

        If lstrClauses.Count > 0 Then
          strSql &= " WHERE " & Join(lstrClauses.ToArray, " AND ")
        End If

        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          ' The parameters become owned by this command, as in GetDataSet, so the caller cannot
          ' reuse them in another call.
          scCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlDataAdapter(scCommand)
            Using objDt As New clsDbTransactionState.clsDtTransactionState
              sdaAdapter.Fill(objDt)
              ' When several rows match, only the first is returned; an empty result leaves
              ' ovResult as Nothing.
              If objDt.Rows.Count > 0 Then
                ovResult = objDt.Rows(0)
              End If
            End Using
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        otracer.Exception(ex)
        Throw
      Catch ex As Exception
        otracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.GetDataRow: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
      End Try
      Return ovResult
    End Using
  End Function

  ''' <summary>
  ''' Single-row read inside stTransaction using the LIKE rule: string values are matched with LIKE
  ''' and all other values with =.
  ''' </summary>
  Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbTransactionState.clsDrTransactionState
    Using otracer As New modPerformance.TraceObject
      Dim ovResult As clsDbTransactionState.clsDrTransactionState = Nothing
      Try
        Dim spParam As SqlParameter
        Dim lstrClauses As New List(Of String)

        Dim strSql As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
         " FROM [TransactionState]"

        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ElseIf TypeOf spParam.Value Is String Then
            lstrClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            lstrClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next

        If lstrClauses.Count > 0 Then
          strSql &= " WHERE " & Join(lstrClauses.ToArray, " AND ")
        End If

        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlDataAdapter(scCommand)
            Using objDt As New clsDbTransactionState.clsDtTransactionState
              sdaAdapter.Fill(objDt)
              ' As in the other GetDataRow overloads, only the first match is kept and no match
              ' yields Nothing.
              If objDt.Rows.Count > 0 Then
                ovResult = objDt.Rows(0)
              End If
            End Using
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        otracer.Exception(ex)
        Throw
      Catch ex As Exception
        otracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.GetDataRow: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
      End Try
      Return ovResult
    End Using
  End Function

  ' ******************************************************************************
  ' Returns a datarow containing the record specified by the primary key.
  ' ******************************************************************************
  Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldTransactionStateID As Long) As clsDbTransactionState.clsDrTransactionState
    Using otracer As New modPerformance.TraceObject
      Dim ovResult As clsDbTransactionState.clsDrTransactionState = Nothing
      Try
        ' The key filter is bound as a parameter, so the read stays within stTransaction without
        ' any caller text in the SQL.
        Dim strSql As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
         " FROM [TransactionState]" & _
           " WHERE [fldTransactionStateID] = @fldTransactionStateID"
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          ' Like the other key lookups, the Long binds as BigInt.
          scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

          Using sdaAdapter As New SqlDataAdapter(scCommand)
            Using objDt As New clsDbTransactionState.clsDtTransactionState
              sdaAdapter.Fill(objDt)
              ' A missing id gives Nothing rather than an exception, so callers must test the
              ' result.
              If objDt.Rows.Count > 0 Then
                ovResult = objDt.Rows(0)
              End If
            End Using
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        otracer.Exception(ex)
        Throw
      Catch ex As Exception
        otracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.GetDataRow: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
      End Try
      Return ovResult
    End Using
  End Function

  ' ******************************************************************************
  ' Returns a strongly-typed datatable containing all records in the TransactionState table, in their default order.
  ' ******************************************************************************
  Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbTransactionState.clsDtTransactionState
    ' Returns every row inside the given transaction as a typed table rather than a dataset.
    Using otracer As New modPerformance.TraceObject
      Try
        Dim strSql As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
         " FROM [TransactionState]"
        ' The transaction is attached so the read works on a connection with a pending
        ' transaction, where the dataset methods cannot run.
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          Using sdaAdapter As New SqlDataAdapter(scCommand)
            Dim otblTransactionState As New clsDbTransactionState.clsDtTransactionState
            ' Unlike GetDataRow, the filled table is returned rather than disposed, so the caller
            ' takes ownership of it.
            sdaAdapter.Fill(otblTransactionState)
            Return otblTransactionState
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        otracer.Exception(ex)
        Throw
      Catch ex As Exception
        otracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Function

End Class
