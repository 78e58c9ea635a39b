Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbDISCOUNTREASON


  ''' <summary>
  ''' Updates a record in the DISCOUNTREASON table
  ''' </summary>
  ''' <param name="scConnection">Sql Connection to be used for the update</param>
  ''' <returns>void</returns>
  ''' <remarks>Updates a record in the DISCOUNTREASON table.</remarks>
  Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal lngfldDiscountResonID As Int64, ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean)
    ' Runs on the caller's connection, which must already be open and is left open. An ID that
    ' matches no row raises nothing, because the affected-row count from ExecuteNonQuery is not
    ' checked.
    Using objTrace As New modPerformance.TraceObject
      Try
        Dim strSQL As String
        strSQL = "UPDATE [DISCOUNTREASON]" & " SET [fldDiscountResonDescription] = @fldDiscountResonDescription, [fldDiscountResonActive] = @fldDiscountResonActive" & " WHERE [fldDiscountResonID] = @fldDiscountResonID"

        Using cmdToExecute As New SqlCommand(strSQL, scConnection)
          ' Five seconds instead of SqlClient's default of 30. A slower statement raises
          ' SqlException, which the general catch below reports as ApplicationException.
          cmdToExecute.CommandTimeout = 5
          cmdToExecute.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
          ' A Nothing description leaves the parameter with no value, which SqlClient treats as
          ' not supplied. The update then fails instead of writing NULL.
          cmdToExecute.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
          cmdToExecute.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive
          cmdToExecute.ExecuteNonQuery()
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        objTrace.Exception(Ex)
        ' Rethrown unwrapped so the abort keeps its type. The runtime re-raises
        ' ThreadAbortException at the end of the catch in any case.
        Throw
      Catch Ex As Exception
        objTrace.Exception(Ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.Update: Error updating record in table ""DISCOUNTREASON"": " & Ex.Message, Ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Updates a record in the DISCOUNTREASON table
  ''' </summary>
  ''' <param name="scConnection">Sql Connection to be used for the update</param>
  ''' <param name="drRow">The data row to by updated</param>
  ''' <returns>void</returns>
  ''' <remarks>Updates a record in the DISCOUNTREASON table.</remarks>
  Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrDISCOUNTREASON)
    ' Same statement as the typed overload, with values taken from drRow. The caller's open
    ' connection is used and left open.
    Using objTrace As New modPerformance.TraceObject
      Try
        Dim strSQL As String
        strSQL = "UPDATE [DISCOUNTREASON]" & " SET [fldDiscountResonDescription] = @fldDiscountResonDescription, [fldDiscountResonActive] = @fldDiscountResonActive" & " WHERE [fldDiscountResonID] = @fldDiscountResonID"

        Using cmdToExecute As New SqlCommand(strSQL, scConnection)
          cmdToExecute.CommandTimeout = 5
          ' Items are sent as they stand, so a DBNull item is written as SQL NULL.
          cmdToExecute.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldDiscountResonID)
          cmdToExecute.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldDiscountResonDescription)
          cmdToExecute.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow.Item(FieldNamefldDiscountResonActive)
          cmdToExecute.ExecuteNonQuery()
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        objTrace.Exception(Ex)
        Throw
      Catch Ex As Exception
        objTrace.Exception(Ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.Update: Error updating record in table ""DISCOUNTREASON"": " & Ex.Message, Ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Updates a record in the DISCOUNTREASON table
  ''' </summary>
  ''' <param name="scConnection">Sql Connection to be used for the update</param>
  ''' <param name="aspParams">An array of SqlParameter objects to be added ot the update command</param>
  ''' <returns>void</returns>
  ''' <remarks>Updates a record in the DISCOUNTREASON table.</remarks>
  Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal lngfldDiscountResonID As Int64, ByVal ParamArray aspParams() As SqlParameter)
    ' Builds SET from the caller's parameters, using each name without its leading '@' as the
    ' column. For example, @fldDiscountResonActive gives "[fldDiscountResonActive] =
    ' @fldDiscountResonActive". The connection must already be open and is not closed here. An
    ' empty array leaves SET with no assignments, so the statement fails and reaches the caller as
    ' ApplicationException.
    Using objTrace As New modPerformance.TraceObject
      Dim strSQL As String
      Dim lstSQLFields As New List(Of String)
      Try
        For Each spParam As SqlParameter In aspParams
          ' This throw is inside the Try, so the general catch wraps it again under the update
          ' error prefix.
          If spParam.ParameterName.StartsWith("@") = False Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          lstSQLFields.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
        Next

        strSQL = "UPDATE [DISCOUNTREASON] SET " & String.Join(", ", lstSQLFields.ToArray) & " WHERE [fldDiscountResonID] = @fldDiscountResonID"

        Using cmdToExecute As New SqlCommand(strSQL, scConnection)
          cmdToExecute.CommandTimeout = 5
          cmdToExecute.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
          cmdToExecute.Parameters.AddRange(aspParams)
          cmdToExecute.ExecuteNonQuery()
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        objTrace.Exception(Ex)
        Throw
      Catch Ex As Exception
        objTrace.Exception(Ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.Update: Error updating record in table ""DISCOUNTREASON"": " & Ex.Message, Ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Updates a record in the DISCOUNTREASON table
  ''' </summary>
  ''' <param name="scConnection">Sql Connection to be used for the update</param>
  ''' <param name="stTransaction">Sql Transaction to be used for the update</param>
  ''' <returns>void</returns>
  ''' <remarks>Updates a record in the DISCOUNTREASON table.</remarks>
  Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldDiscountResonID As Int64, ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean)
    ' Use this overload when a local transaction is open on scConnection, because SqlClient
    ' rejects commands on that connection that do not carry the transaction. stTransaction must
    ' belong to scConnection. Commit and rollback stay with the caller.
    Using objTrace As New modPerformance.TraceObject
      Try
        Dim strSQL As String
        strSQL = "UPDATE [DISCOUNTREASON]" & " SET [fldDiscountResonDescription] = @fldDiscountResonDescription, [fldDiscountResonActive] = @fldDiscountResonActive" & " WHERE [fldDiscountResonID] = @fldDiscountResonID"

        Using cmdToExecute As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdToExecute.CommandTimeout = 5
          cmdToExecute.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
          cmdToExecute.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
          cmdToExecute.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive
          cmdToExecute.ExecuteNonQuery()
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        objTrace.Exception(Ex)
        Throw
      Catch Ex As Exception
        objTrace.Exception(Ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.Update: Error updating record in table ""DISCOUNTREASON"": " & Ex.Message, Ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Updates a record in the DISCOUNTREASON table
  ''' </summary>
  ''' <param name="scConnection">Sql Connection to be used for the update</param>
  ''' <param name="stTransaction">Sql Transaction to be used for the update</param>
  ''' <param name="drRow">The data row to by updated</param>
  ''' <returns>void</returns>
  ''' <remarks>Updates a record in the DISCOUNTREASON table.</remarks>
  Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrDISCOUNTREASON)
    ' Row-based form of the transactional update. Items are sent as they stand, so DBNull becomes
    ' NULL.
    Using objTrace As New modPerformance.TraceObject
      Try
        Dim strSQL As String
        strSQL = "UPDATE [DISCOUNTREASON]" & " SET [fldDiscountResonDescription] = @fldDiscountResonDescription, [fldDiscountResonActive] = @fldDiscountResonActive" & " WHERE [fldDiscountResonID] = @fldDiscountResonID"

        Using cmdToExecute As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdToExecute.CommandTimeout = 5
          cmdToExecute.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldDiscountResonID)
          cmdToExecute.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldDiscountResonDescription)
          cmdToExecute.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow.Item(FieldNamefldDiscountResonActive)
          cmdToExecute.ExecuteNonQuery()
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        objTrace.Exception(Ex)
        Throw
      Catch Ex As Exception
        objTrace.Exception(Ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.Update: Error updating record in table ""DISCOUNTREASON"": " & Ex.Message, Ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Updates a record in the DISCOUNTREASON table
  ''' </summary>
  ''' <param name="scConnection">Sql Connection to be used for the update</param>
  ''' <param name="stTransaction">Sql Transaction to be used for the update</param>
  ''' <param name="aspParams">An array of SqlParameter objects to be added ot the update command</param>
  ''' <returns>void</returns>
  ''' <remarks>Updates a record in the DISCOUNTREASON table.</remarks>
  Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldDiscountResonID As Int64, ByVal ParamArray aspParams() As SqlParameter)
    ' Transactional form of the parameter-array update. Each parameter name without its '@'
    ' becomes the SET column, and an empty array makes the statement fail.
    Using objTrace As New modPerformance.TraceObject
      Dim strSQL As String
      Dim lstSQLFields As New List(Of String)
      Try
        For Each spParam As SqlParameter In aspParams
          If spParam.ParameterName.StartsWith("@") = False Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          lstSQLFields.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
        Next

        strSQL = "UPDATE [DISCOUNTREASON] SET " & String.Join(", ", lstSQLFields.ToArray) & " WHERE [fldDiscountResonID] = @fldDiscountResonID"

        Using cmdToExecute As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdToExecute.CommandTimeout = 5
          cmdToExecute.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
          cmdToExecute.Parameters.AddRange(aspParams)
          cmdToExecute.ExecuteNonQuery()
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        objTrace.Exception(Ex)
        Throw
      Catch Ex As Exception
        objTrace.Exception(Ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.Update: Error updating record in table ""DISCOUNTREASON"": " & Ex.Message, Ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Gets an empty data row for the table
  ''' </summary>
  ''' <returns>An empty data row for the table</returns>
  Friend Shared Function GetDataRow() As clsDrDISCOUNTREASON
    ' Returns whichever row the server yields first, or Nothing when the table has no rows. There
    ' is no ORDER BY, so which row comes back is not fixed. Opens and closes its own connection
    ' from g_strConnectionString, so it never joins a caller's transaction.
    Using objTrace As New modPerformance.TraceObject
      Dim drRow As clsDrDISCOUNTREASON = Nothing
      Try
        Dim strSql As String

        strSql = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & " FROM [DISCOUNTREASON]"
        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using cmdToExecute As New SqlCommand(strSql, scConnection)
            cmdToExecute.CommandTimeout = 5
            Using dapToFill As New SqlDataAdapter(cmdToExecute)
              Using dtToFillFrom As New clsDtDISCOUNTREASON
                dapToFill.Fill(dtToFillFrom)
                If dtToFillFrom.Rows.Count > 0 Then
                  drRow = dtToFillFrom.Rows(0)
                End If
              End Using
            End Using
          End Using

          scConnection.Close()
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        objTrace.Exception(Ex)
        Throw
      Catch Ex As Exception
        objTrace.Exception(Ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataRow: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)
      End Try
      Return drRow
    End Using
  End Function

  ''' <summary>
  ''' Gets a data row for the table based on the passed in search parameters
  ''' </summary>
  ''' <param name="aspParams">An array of SqlParameter objects to be used in the WHERE clause</param>
  ''' <returns>A single row of data from the table</returns>
  ''' <remarks>The search uses the equals operator and is ANDed together</remarks>
  Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrDISCOUNTREASON
    ' The conditions are equality tests joined with AND. An empty array adds no WHERE, so the
    ' first row of the whole table is returned. Several matches return only the first, and no
    ' match returns Nothing.
    Using objTrace As New modPerformance.TraceObject
      Dim drRow As clsDrDISCOUNTREASON = Nothing
      Try
        Dim strSQL As String
        strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & " FROM [DISCOUNTREASON]"

        Dim lstSQLWhere As New List(Of String)
        For Each spParam As SqlParameter In aspParams
          If spParam.ParameterName.StartsWith("@") = False Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' Trim strips '@' from both ends, whereas Update uses TrimStart. The parameter name
          ' therefore has to be the column name. For example, @fldDiscountResonID gives
          ' "[fldDiscountResonID] = @fldDiscountResonID".
          lstSQLWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        If lstSQLWhere.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(lstSQLWhere.ToArray, " AND ")
        End If

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using cmdToExecute As New SqlCommand(strSQL, scConnection)
            cmdToExecute.CommandTimeout = 5
            cmdToExecute.Parameters.AddRange(aspParams)
            Using dapToFill As New SqlDataAdapter(cmdToExecute)
              Using dtToFillFrom As New clsDtDISCOUNTREASON
                dapToFill.Fill(dtToFillFrom)
                If dtToFillFrom.Rows.Count > 0 Then
                  drRow = dtToFillFrom.Rows(0)
                End If
              End Using
            End Using
          End Using

          scConnection.Close()
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        objTrace.Exception(Ex)
        Throw
      Catch Ex As Exception
        objTrace.Exception(Ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataRow: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)
      End Try
      Return drRow
    End Using
  End Function

  ''' <summary>
  ''' Gets a data row for the table based on the passed in search parameters which must be true with surrounded by wildcards
  ''' </summary>
  ''' <param name="aspParams">An array of SqlParameter objects to be used in the WHERE clause</param>
  ''' <returns>A single row of data from the table</returns>
  ''' <remarks>The search uses the "like" operator and is ANDed together</remarks>
  Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrDISCOUNTREASON
    ' String values are compared with LIKE exactly as given, and no wildcards are added here.
    ' "%Staff%" matches any description containing Staff, while "Staff" matches only that exact
    ' text. Non-string values use equality.
    Using objTrace As New modPerformance.TraceObject
      Dim drRow As clsDrDISCOUNTREASON = Nothing
      Try
        Dim strSQL As String
        strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & " FROM [DISCOUNTREASON]"

        Dim lstSQLWhere As New List(Of String)
        For Each spParam As SqlParameter In aspParams
          If spParam.ParameterName.StartsWith("@") = False Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' The test looks at the runtime type of Value, not at SqlDbType. A DBNull value takes
          ' the equality branch, and under standard NULL comparison "= NULL" matches no row.
          If TypeOf spParam.Value Is String Then
            lstSQLWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            lstSQLWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        If lstSQLWhere.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(lstSQLWhere.ToArray, " AND ")
        End If

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using cmdToExecute As New SqlCommand(strSQL, scConnection)
            cmdToExecute.CommandTimeout = 5
            cmdToExecute.Parameters.AddRange(aspParams)
            Using dapToFill As New SqlDataAdapter(cmdToExecute)
              Using dtToFillFrom As New clsDtDISCOUNTREASON
                dapToFill.Fill(dtToFillFrom)
                If dtToFillFrom.Rows.Count > 0 Then
                  drRow = dtToFillFrom.Rows(0)
                End If
              End Using
            End Using
          End Using

          scConnection.Close()
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        objTrace.Exception(Ex)
        Throw
      Catch Ex As Exception
        objTrace.Exception(Ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataRow: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)
      End Try
      Return drRow
    End Using
  End Function

  ''' <summary>
  ''' Gets a data row for the table
  ''' </summary>
  ''' <returns>A single row of data from the table</returns>
  Friend Shared Function GetDataRow(ByVal lngfldDiscountResonID As Int64) As clsDrDISCOUNTREASON
    ' Returns Nothing when no row has this ID.
    Using objTrace As New modPerformance.TraceObject
      Dim drRow As clsDrDISCOUNTREASON = Nothing
      Try
        Dim strSql As String

        strSql = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & " FROM [DISCOUNTREASON] WHERE [fldDiscountResonID] = @fldDiscountResonID"
        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using cmdToExecute As New SqlCommand(strSql, scConnection)
            cmdToExecute.CommandTimeout = 5
            ' AddWithValue infers BigInt from an Int64, which matches the typed parameters used by
            ' Update.
            cmdToExecute.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
            Using dapToFill As New SqlDataAdapter(cmdToExecute)
              Using dtToFillFrom As New clsDtDISCOUNTREASON
                dapToFill.Fill(dtToFillFrom)
                If dtToFillFrom.Rows.Count > 0 Then
                  drRow = dtToFillFrom.Rows(0)
                End If
              End Using
            End Using
          End Using

          scConnection.Close()
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        objTrace.Exception(Ex)
        Throw
      Catch Ex As Exception
        objTrace.Exception(Ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataRow: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)
      End Try
      Return drRow
    End Using
  End Function

  ''' <summary>
  ''' Gets a all rows from this table
  ''' </summary>
  ''' <returns>All rows of data from the table</returns>
  Friend Shared Function GetDataTable() As clsDtDISCOUNTREASON
    ' Returns an empty table, not Nothing, when there are no rows. A failure throws instead of
    ' returning.
    Using objTrace As New modPerformance.TraceObject
      Dim dtToFillFrom As clsDtDISCOUNTREASON
      Try
        Dim strSql As String

        strSql = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & " FROM [DISCOUNTREASON]"
        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using cmdToExecute As New SqlCommand(strSql, scConnection)
            cmdToExecute.CommandTimeout = 5
            Using dapToFill As New SqlDataAdapter(cmdToExecute)
              dtToFillFrom = New clsDtDISCOUNTREASON
              dapToFill.Fill(dtToFillFrom)
            End Using
          End Using

          scConnection.Close()
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        objTrace.Exception(Ex)
        Throw
      Catch Ex As Exception
        objTrace.Exception(Ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)
      End Try
      Return dtToFillFrom
    End Using
  End Function

  ''' <summary>
  ''' Gets rows from this table in the sort order specified
  ''' </summary>
  ''' <param name="strOrderBy">The ORDER BY clause argument. Do not include the ORDER BY.</param>
  ''' <returns>All rows of data from the table in the sort order specified</returns>
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtDISCOUNTREASON
    Using objTrace As New modPerformance.TraceObject
      Dim dtToFillFrom As clsDtDISCOUNTREASON
      Try
        Dim strSql As String

        ' The ORDER BY text is concatenated into the SQL, so it may only be a comma-separated list
        ' of column names, each plain or bracketed, optionally dotted and followed by ASC or DESC.
        ' "[fldDiscountResonDescription] DESC, fldDiscountResonID" passes; quotes, semicolons,
        ' hyphens, parentheses and further words are rejected. Nothing or an empty string also
        ' fails, because the pattern requires at least one column name. This throw is inside the
        ' Try, so the catch below wraps it again.
        If strOrderBy Is Nothing OrElse Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then
          Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        strSql = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & " FROM [DISCOUNTREASON]" & " ORDER BY " & strOrderBy
        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using cmdToExecute As New SqlCommand(strSql, scConnection)
            cmdToExecute.CommandTimeout = 5
            Using dapToFill As New SqlDataAdapter(cmdToExecute)
              dtToFillFrom = New clsDtDISCOUNTREASON
              dapToFill.Fill(dtToFillFrom)
            End Using
          End Using

          scConnection.Close()
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        objTrace.Exception(Ex)
        Throw
      Catch Ex As Exception
        objTrace.Exception(Ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)
      End Try
      Return dtToFillFrom
    End Using
  End Function

  ''' <summary>
  ''' Gets rows from the table that match the where condition
  ''' </summary>
  ''' <param name="aspParams">An array of SqlParameter objects to be used in the WHERE clause</param>
  ''' <returns>All rows of data from the table in the sort order specified</returns>
  ''' <remarks>The search uses the equals operator and is ANDed together</remarks>
  Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtDISCOUNTREASON
    ' The conditions are equality tests joined with AND. An empty array returns every row. No
    ' match gives an empty table, never Nothing.
    Using objTrace As New modPerformance.TraceObject
      Dim dtToFillFrom As clsDtDISCOUNTREASON
      Try
        Dim strSQL As String
        strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & " FROM [DISCOUNTREASON]"

        Dim lstSQLWhere As New List(Of String)
        For Each spParam As SqlParameter In aspParams
          If spParam.ParameterName.StartsWith("@") = False Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          lstSQLWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        If lstSQLWhere.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(lstSQLWhere.ToArray, " AND ")
        End If

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using cmdToExecute As New SqlCommand(strSQL, scConnection)
            cmdToExecute.CommandTimeout = 5
            cmdToExecute.Parameters.AddRange(aspParams)
            Using dapToFill As New SqlDataAdapter(cmdToExecute)
              dtToFillFrom = New clsDtDISCOUNTREASON
              dapToFill.Fill(dtToFillFrom)
            End Using
          End Using

          scConnection.Close()
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        objTrace.Exception(Ex)
        Throw
      Catch Ex As Exception
        objTrace.Exception(Ex)
        Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)
      End Try
      Return dtToFillFrom
    End Using
  End Function

End Class
