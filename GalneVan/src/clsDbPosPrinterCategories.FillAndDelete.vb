Imports GalneVan.clsDbPosPrinterCategories
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Threading

Partial Public NotInheritable Class clsDbPosPrinterCategories

  'Instance Methods. These can be used multiple times within a transaction. If the data in the database changes when the transaction
  'is in progress but not committed then the transaction will read the data (in the DataSet) and that is loaded with the
  'transaction and does not represent the database. If you create the DataSet inside the transaction then it will share the same
  'transaction and any changes to the database in the transaction will be used in the DataSet as well.

  ' **************************************************************************************************************
  ' Strongly typed methods generated for SELECT queries for table "PosPrinterCategories"

  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
    ' Reads every row of the table into dsDataSet, using the caller's connection and transaction.
    Using p_oTrace As New TraceObject
      Try
        Dim strSQL As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID]" _
            & " FROM [PosPrinterCategories]"
        ' If the connection has a pending SqlTransaction, the command must be given that same
        ' transaction or ADO.NET refuses to run it. Pass Nothing only when no transaction is
        ' pending.
        Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          ' Sixty seconds, twice the ADO.NET default of thirty.
          sqlCommand.CommandTimeout = 60
          ' The adapter opens the connection if it is closed and closes it again afterwards. A
          ' connection that is already open is left open.
          Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
            ' Rows land in the DataSet table named "PosPrinterCategories", which is created if
            ' missing. Calling again adds to the rows already there. If the table has a primary
            ' key, rows with a matching key are refreshed instead of added.
            sqlDataAdapter.Fill(dsDataSet, "PosPrinterCategories")
          End Using

        End Using
      Catch e As ThreadAbortException
        p_oTrace.Exception(e)
        Throw
      Catch e As Exception
        p_oTrace.Exception(e)
        ' Any other failure is wrapped in an ApplicationException whose message names the table
        ' and ends with the original message. The original exception is kept as the inner
        ' exception.
        Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & e.Message, e)
      End Try
    End Using

  End Sub

  ' **************************************************************************************************************
  ' Strongly typed methods generated or additional Fill methods using an alternate ORDER BY clause


  'Strongly typed "FillSort" method with a single "ORDER BY" column
  #Disable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
  '''	<summary>
  '''	Optional order by ready method used to sort all differently by overriding the order in which they are return.
  '''	</summary>
  '''	<param name="dsDataSet">DataSet to fill with the query.</param>
  '''	<param name="strOrderBy">String of the column or columns to order the query.</param>
  '''	<param name="scConnection">Connection to the SQL Server.</param>
  '''	<param name="stTransaction">Current transaction to perform the queries.</param>
  #Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
    Using p_oTrace As New TraceObject
      Try
        If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
          Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        Dim strSQL As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID]" _
            & " FROM [PosPrinterCategories] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          sqlCommand.CommandTimeout = 60
          Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
            sqlDataAdapter.Fill(dsDataSet, "PosPrinterCategories")
          End Using

        End Using
      Catch e As ThreadAbortException
        p_oTrace.Exception(e)
        Throw
      Catch e As Exception
        p_oTrace.Exception(e)
        Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & e.Message, e)
      End Try
    End Using

  End Sub

  ' **************************************************************************************************************
  ' Strongly typed methods generated for SELECT queries for table "PosPrinterCategories" filtered by parameters

  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
    ' Reads only rows whose columns equal all of the given parameter values.
    Using p_oTrace As New TraceObject
      Try

        Dim sqlParameter As SqlParameter
        Dim alstrWhere As New List(Of String)
        Dim strSQL As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID]" _
            & " FROM [PosPrinterCategories]"
        For Each sqlParameter In aspParams
          If Not sqlParameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
          End If
          ' The column name is the parameter name with its "@" stripped, so each name must match a
          ' column exactly. For example, "@CategoryID" becomes "[CategoryID] = @CategoryID".
          ' Several parameters are joined with AND.
          alstrWhere.Add("[" & sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParameter.ParameterName)
        Next
        ' With no parameters no WHERE clause is added, and every row of the table is read.
        If alstrWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
        End If

        Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          sqlCommand.CommandTimeout = 60
          ' The SqlParameter objects now belong to this command's parameter collection. Pass new
          ' parameter instances on each call, because a parameter already held by another
          ' collection cannot be added again.
          sqlCommand.Parameters.AddRange(aspParams)
          Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
            sqlDataAdapter.Fill(dsDataSet, "PosPrinterCategories")
          End Using

        End Using
      Catch e As ThreadAbortException
        p_oTrace.Exception(e)
        Throw
      Catch e As Exception
        p_oTrace.Exception(e)
        Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & e.Message, e)
      End Try
    End Using

  End Sub

  #Disable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
  '''	<summary>
  '''	Strongly typed fill method that allows you to pass in a Transaction, ORDER BY <paramref name="strOrderBy"/> clause and Parameters.
  '''	</summary>
  '''	<param name="dsDataSet">DataSet to fill with the query.</param>
  '''	<param name="strOrderBy">String of the column or columns to order the query.</param>
  '''	<param name="scConnection">Connection to the SQL Server.</param>
  '''	<param name="stTransaction">Current transaction to perform the queries.</param>
  '''	<param name="aspParams">Key/value pair of column names to filters and values to search.</param>
  #Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
    Using p_oTrace As New TraceObject
      Try

        Dim sqlParameter As SqlParameter
        Dim alstrWhere As New List(Of String)
        Dim strSQL As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID]" _
            & " FROM [PosPrinterCategories]"
        For Each sqlParameter In aspParams
          If Not sqlParameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
          End If
          alstrWhere.Add("[" & sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParameter.ParameterName)
        Next
        If alstrWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
        End If

        ' The ORDER BY text is checked after the WHERE clause is built but before any command is
        ' created, so a rejected value never reaches the server.
        If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
          Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          sqlCommand.CommandTimeout = 60
          sqlCommand.Parameters.AddRange(aspParams)
          Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
            sqlDataAdapter.Fill(dsDataSet, "PosPrinterCategories")
          End Using

        End Using
      Catch e As ThreadAbortException
        p_oTrace.Exception(e)
        Throw
      Catch e As Exception
        p_oTrace.Exception(e)
        Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & e.Message, e)
      End Try
    End Using

  End Sub

  ' **************************************************************************************************************
  ' Strongly typed methods generated for SELECT queries for table "PosPrinterCategories" filtered using the LIKE comparator

  Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
    ' Works like the filtered Fill, except that string values are pattern-matched.
    Using p_oTrace As New TraceObject
      Try

        Dim sqlParameter As SqlParameter
        Dim alstrWhere As New List(Of String)
        Dim strSQL As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID]" _
            & " FROM [PosPrinterCategories]"
        For Each sqlParameter In aspParams
          If Not sqlParameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
          End If
          ' String values are compared with LIKE, so the caller supplies any wildcards. For
          ' example, "ab%" matches values starting with "ab". Values of any other type are
          ' compared with "=".
          If TypeOf sqlParameter.Value Is String Then
            alstrWhere.Add("[" & sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sqlParameter.ParameterName)
          Else
            alstrWhere.Add("[" & sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParameter.ParameterName)
          End If
        Next
        If alstrWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
        End If

        Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          sqlCommand.CommandTimeout = 60
          sqlCommand.Parameters.AddRange(aspParams)
          Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
            sqlDataAdapter.Fill(dsDataSet, "PosPrinterCategories")
          End Using

        End Using
      Catch e As ThreadAbortException
        p_oTrace.Exception(e)
        Throw
      Catch e As Exception
        p_oTrace.Exception(e)
        Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & e.Message, e)
      End Try
    End Using

  End Sub

  #Disable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
  '''	<summary>
  '''	Strongly typed LIKE fill method that allows you to pass in a Transaction, ORDER BY <paramref name="strOrderBy"/> clause and Parameters..
  '''	</summary>
  '''	<param name="dsDataSet">DataSet to fill with the query.</param>
  '''	<param name="strOrderBy">String of the column or columns to order the query.</param>
  '''	<param name="scConnection">Connection to the SQL Server.</param>
  '''	<param name="stTransaction">Current transaction to perform the queries.</param>
  '''	<param name="aspParams">Key/value pair of column names to filters and values to search.</param>
  #Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
  Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
    Using p_oTrace As New TraceObject
      Try

        Dim sqlParameter As SqlParameter
        Dim alstrWhere As New List(Of String)
        Dim strSQL As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID]" _
            & " FROM [PosPrinterCategories]"
        For Each sqlParameter In aspParams
          If Not sqlParameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
          End If
          If TypeOf sqlParameter.Value Is String Then
            alstrWhere.Add("[" & sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sqlParameter.ParameterName)
          Else
            alstrWhere.Add("[" & sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParameter.ParameterName)
          End If
        Next
        If alstrWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
        End If

        If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
          Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          sqlCommand.CommandTimeout = 60
          sqlCommand.Parameters.AddRange(aspParams)
          Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
            sqlDataAdapter.Fill(dsDataSet, "PosPrinterCategories")
          End Using

        End Using
      Catch e As ThreadAbortException
        p_oTrace.Exception(e)
        Throw
      Catch e As Exception
        p_oTrace.Exception(e)
        Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & e.Message, e)
      End Try
    End Using

  End Sub

  ' **************************************************************************************************************
  ' Strongly typed methods generated for SELECT queries for table "PosPrinterCategories" for primary key fields

  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosPrinterCategoryID As Guid)
    Using p_oTrace As New TraceObject
      Try
        Dim strSQL As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID]" _
            & " FROM [PosPrinterCategories]" _
            & " WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"
        Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          sqlCommand.CommandTimeout = 60
          ' The Guid is sent as a uniqueidentifier parameter, so the id is matched by value rather
          ' than by text.
          sqlCommand.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)
          Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
            sqlDataAdapter.Fill(dsDataSet, "PosPrinterCategories")
          End Using

        End Using
      Catch e As ThreadAbortException
        p_oTrace.Exception(e)
        Throw
      Catch e As Exception
        p_oTrace.Exception(e)
        Throw New ApplicationException("clsDbPosPrinterCategories.Fill: Error retrieving data from table ""PosPrinterCategories"": " & e.Message, e)
      End Try
    End Using

  End Sub

  ' **************************************************************************************************************
  ' Strongly typed methods generated for DELETE queries for table "PosPrinterCategories" filtered by parameters

  Friend Shared Sub Delete(ByVal guidPosPrinterCategoryID As Guid)
    ' Deletes one row by id on a separate connection opened from g_strConnectionString.
    Using p_oTrace As New TraceObject
      Try
        Dim strSQL As String = "DELETE FROM [PosPrinterCategories]" _
            & " WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"
        ' Runs on a new connection of its own, so it is not part of any SqlTransaction the caller
        ' holds on another connection. Deleting an id that does not exist affects no rows and
        ' raises no error.
        Using sccConnection As New SqlConnection(g_strConnectionString)
          sccConnection.Open()
          Using sqlCommand As New SqlCommand(strSQL, sccConnection)
            sqlCommand.CommandTimeout = 60
            sqlCommand.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)
            sqlCommand.ExecuteNonQuery()
          End Using
          sccConnection.Close()
        End Using
      Catch e As ThreadAbortException
        p_oTrace.Exception(e)
        Throw
      Catch e As Exception
        p_oTrace.Exception(e)
        Throw New ApplicationException("clsDbPosPrinterCategories.Delete: Error deleting data from table ""PosPrinterCategories"": " & e.Message, e)
      End Try
    End Using

  End Sub

  ' **************************************************************************************************************
  ' Strongly typed methods generated for DELETE queries for table "PosPrinterCategories"

  Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
    ' Deletes the rows whose columns equal all of the given parameter values, on a separate
    ' connection.
    Using p_oTrace As New TraceObject
      Try

        Dim sqlParameter As SqlParameter
        Dim alstrWhere As New List(Of String)
        Dim strSQL As String = "DELETE FROM [PosPrinterCategories]"
        Using sccConnection As New SqlConnection(g_strConnectionString)
          ' The connection is opened before the parameter names are checked. A bad name therefore
          ' throws inside the Using block, which still closes the connection.
          sccConnection.Open()
          For Each sqlParameter In aspParams
            If Not sqlParameter.ParameterName.StartsWith("@") Then
              Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
            End If
            alstrWhere.Add("[" & sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParameter.ParameterName)
          Next
          ' With no parameters no WHERE clause is added, and the statement deletes every row in
          ' the table.
          If alstrWhere.Count > 0 Then
            strSQL &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
          End If

          Using sqlCommand As New SqlCommand(strSQL, sccConnection)
            sqlCommand.CommandTimeout = 60
            sqlCommand.Parameters.AddRange(aspParams)
            sqlCommand.ExecuteNonQuery()
          End Using
          sccConnection.Close()
        End Using
      Catch e As ThreadAbortException
        p_oTrace.Exception(e)
        Throw
      Catch e As Exception
        p_oTrace.Exception(e)
        Throw New ApplicationException("clsDbPosPrinterCategories.Delete: Error deleting data from table ""PosPrinterCategories"": " & e.Message, e)
      End Try
    End Using

  End Sub

  ' **************************************************************************************************************
  ' Strongly typed methods generated for DELETE queries for table "PosPrinterCategories" using connection and filtered by parameters

  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidPosPrinterCategoryID As Guid)
    Using p_oTrace As New TraceObject
      Try
        Dim strSQL As String = "DELETE FROM [PosPrinterCategories]" _
            & " WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"
        ' The connection must already be open. No transaction is set, so this overload cannot run
        ' while the connection has a pending SqlTransaction; the overload that takes the
        ' transaction covers that case.
        Using sqlCommand As New SqlCommand(strSQL, scConnection)
          sqlCommand.CommandTimeout = 60
          sqlCommand.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)
          sqlCommand.ExecuteNonQuery()
        End Using
      Catch e As ThreadAbortException
        p_oTrace.Exception(e)
        Throw
      Catch e As Exception
        p_oTrace.Exception(e)
        Throw New ApplicationException("clsDbPosPrinterCategories.Delete: Error deleting data from table ""PosPrinterCategories"": " & e.Message, e)
      End Try
    End Using

  End Sub

  ' **************************************************************************************************************
  ' Strongly typed methods generated for DELETE queries for table "PosPrinterCategories" using connection

  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
    Using p_oTrace As New TraceObject
      Try

        Dim sqlParameter As SqlParameter
        Dim alstrWhere As New List(Of String)
        Dim strSQL As String = "DELETE FROM [PosPrinterCategories]"
        For Each sqlParameter In aspParams
          If Not sqlParameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
          End If
          alstrWhere.Add("[" & sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParameter.ParameterName)
        Next
        ' With no parameters no WHERE clause is added, and every row in the table is deleted.
        If alstrWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
        End If

        Using sqlCommand As New SqlCommand(strSQL, scConnection)
          sqlCommand.CommandTimeout = 60
          sqlCommand.Parameters.AddRange(aspParams)
          sqlCommand.ExecuteNonQuery()
        End Using
      Catch e As ThreadAbortException
        p_oTrace.Exception(e)
        Throw
      Catch e As Exception
        p_oTrace.Exception(e)
        Throw New ApplicationException("clsDbPosPrinterCategories.Delete: Error deleting data from table ""PosPrinterCategories"": " & e.Message, e)
      End Try
    End Using

  End Sub

  ' **************************************************************************************************************
  ' Strongly typed methods generated for DELETE queries for table "PosPrinterCategories" using connection and transaction and filtered by parameters

  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosPrinterCategoryID As Guid)
    ' Deletes one row by id inside the caller's transaction. The connection must be open and must
    ' own that transaction.
    Using p_oTrace As New TraceObject
      Try
        Dim strSQL As String = "DELETE FROM [PosPrinterCategories]" _
            & " WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"
        Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          sqlCommand.CommandTimeout = 60
          sqlCommand.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)
          sqlCommand.ExecuteNonQuery()
        End Using
      Catch e As ThreadAbortException
        p_oTrace.Exception(e)
        Throw
      Catch e As Exception
        p_oTrace.Exception(e)
        Throw New ApplicationException("clsDbPosPrinterCategories.Delete: Error deleting data from table ""PosPrinterCategories"": " & e.Message, e)
      End Try
    End Using

  End Sub

  ' **************************************************************************************************************
  ' Strongly typed methods generated for DELETE queries for table "PosPrinterCategories" using connection and transaction

  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
    Using p_oTrace As New TraceObject
      Try

        Dim sqlParameter As SqlParameter
        Dim alstrWhere As New List(Of String)
        Dim strSQL As String = "DELETE FROM [PosPrinterCategories]"
        For Each sqlParameter In aspParams
          If Not sqlParameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
          End If
          alstrWhere.Add("[" & sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParameter.ParameterName)
        Next
        ' With no parameters no WHERE clause is added, and every row in the table is deleted
        ' within the transaction.
        If alstrWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
        End If

        Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          sqlCommand.CommandTimeout = 60
          sqlCommand.Parameters.AddRange(aspParams)
          sqlCommand.ExecuteNonQuery()
        End Using
      Catch e As ThreadAbortException
        p_oTrace.Exception(e)
        Throw
      Catch e As Exception
        p_oTrace.Exception(e)
        Throw New ApplicationException("clsDbPosPrinterCategories.Delete: Error deleting data from table ""PosPrinterCategories"": " & e.Message, e)
      End Try
    End Using

  End Sub

  ' **************************************************************************************************************
  ' Convenience functions for filtering DataTable rows, the following are performed on an existing DataTable
  ' that has been read from the database already. Both functions allow you to search a DataTable using
  ' "named" parameters extracted from column names. For example, LookupDataRowFromTable(dtStudents, "@StudentID", 1001)
  ' will return the DataRow in DataTable "dtStudents.Select("StudentID = 1001")" (note the leading "@" is stripped).
  ' LookupDataRowFromTable(), if the search returns zero rows then Nothing is returned. If the search returns
  ' more than one DataRow, then only the first is returned.

  ' Function to lookup and return a single DataRow from a DataTable given search parameters
  ' Warning: If no rows found return null DataRow, if more than one row found then only the first is returned

  Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPosPrinterCategories, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosPrinterCategories
    Using p_oTrace As New TraceObject
      Dim alstrWhere As New List(Of String)
      Try

        Dim sqlParameter As SqlParameter
        For Each sqlParameter In aspParams
          If Not sqlParameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
          End If
          ' The string test runs before IsNumeric so that digit-only strings such as "123" stay
          ' quoted text instead of being compared as numbers.
          If TypeOf sqlParameter.Value Is String Then
            ' A string is quoted with its single quotes doubled, so O'Neil becomes 'O''Neil'. Only
            ' the first character of the parameter name is removed to form the column name.
            alstrWhere.Add(sqlParameter.ParameterName.Substring(1) & " = '" & CType(sqlParameter.Value, String).Replace("'", "''") & "'")
          ElseIf TypeOf sqlParameter.Value Is Boolean Then
            ' Concatenation writes True or False, which DataTable filter expressions accept.
            alstrWhere.Add(sqlParameter.ParameterName.Substring(1) & " = " & CBool(sqlParameter.Value))
          ElseIf TypeOf sqlParameter.Value Is DateTime Then
            ' Dates are written as a #...# literal in invariant month-first form, so the filter
            ' reads the same under every culture.
            alstrWhere.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, sqlParameter.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", sqlParameter.Value))
          ElseIf IsNumeric(sqlParameter.Value) Then
            ' Invariant formatting keeps "." as the decimal separator, giving 1.5 rather than
            ' "1,5" under a comma-decimal culture.
            alstrWhere.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, sqlParameter.ParameterName.Substring(1) & " = {0}", sqlParameter.Value))
          ElseIf TypeOf sqlParameter.Value Is Guid Then
            ' A Guid is written as quoted text in its hyphenated 36-character form.
            alstrWhere.Add(sqlParameter.ParameterName.Substring(1) & " = '" & CType(sqlParameter.Value, Guid).ToString & "'")
          Else
            ' DBNull values also end up here, so a lookup cannot match a null column.
            Throw New ApplicationException("Cannot select by data type '" & sqlParameter.Value.GetType().ToString & "' on field [" & sqlParameter.ParameterName.Substring(1) & "]")
          End If
        Next

        Dim adrDataRows() As clsDrPosPrinterCategories

        ' With no parameters the filter is an empty string, which selects every row, so the first
        ' row of the table is returned.
        adrDataRows = CType(dtTable.Select(Join(alstrWhere.ToArray, " AND ")), clsDrPosPrinterCategories())

        If adrDataRows Is Nothing OrElse adrDataRows.Length = 0 Then
          Return Nothing

        Else
          Return adrDataRows(0)

        End If

      Catch e As ThreadAbortException
        ' Thread aborts are re-thrown here without being logged, unlike the other exceptions
        ' below.
        Throw
      Catch e As Exception
        p_oTrace.Exception(e)
        Throw New ApplicationException("clsDbPosPrinterCategories.LookupDataRowFromTable: Error filtering data in table ""PosPrinterCategories"": " & e.Message, e)
      End Try
    End Using

  End Function

  ' Function to lookup and return a DataTable of DataRow's from another DataTable given search parameters

  Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPosPrinterCategories, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPrinterCategories
    Using p_oTrace As New TraceObject
      Dim alstrWhere As New List(Of String)
      Try

        Dim sqlParameter As SqlParameter

        Dim adrRows() As clsDrPosPrinterCategories
        Dim adrRow As clsDrPosPrinterCategories
        ' Matches are copied into this new table with ImportRow, which keeps their values and row
        ' state. Edits to the result do not change dtTable.
        Dim dtLookupTable As New clsDtPosPrinterCategories()

        For Each sqlParameter In aspParams

          If Not sqlParameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
          End If
          If TypeOf sqlParameter.Value Is String Then
            alstrWhere.Add(sqlParameter.ParameterName.Substring(1) & " = '" & CType(sqlParameter.Value, String).Replace("'", "''") & "'")
          ElseIf TypeOf sqlParameter.Value Is Boolean Then
            alstrWhere.Add(sqlParameter.ParameterName.Substring(1) & " = " & CBool(sqlParameter.Value))
          ElseIf TypeOf sqlParameter.Value Is DateTime Then
            alstrWhere.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, sqlParameter.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", sqlParameter.Value))
          ElseIf IsNumeric(sqlParameter.Value) Then
            'the following is locale safe
            alstrWhere.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, sqlParameter.ParameterName.Substring(1) & " = {0}", sqlParameter.Value))
          ElseIf TypeOf sqlParameter.Value Is Guid Then
            alstrWhere.Add(sqlParameter.ParameterName.Substring(1) & " = '" & CType(sqlParameter.Value, Guid).ToString & "'")
          Else
            Throw New ApplicationException("Cannot select by data type '" & sqlParameter.Value.GetType().ToString & "' on field [" & sqlParameter.ParameterName.Substring(1) & "]")
          End If

        Next

        ' With no parameters the empty filter selects every row, and the result is a copy of the
        ' whole table.
        adrRows = CType(dtTable.Select(Join(alstrWhere.ToArray, " AND ")), clsDrPosPrinterCategories())

        If Not adrRows Is Nothing Then
          For Each adrRow In adrRows
            dtLookupTable.ImportRow(adrRow)
          Next
        End If

        ' When nothing matches, the result is an empty table, never Nothing.
        Return dtLookupTable

      Catch e As ThreadAbortException
        Throw
      Catch e As Exception
        p_oTrace.Exception(e)
        Throw New ApplicationException("clsDbPosPrinterCategories.LookupDataTableFromTable: Error filtering data in table ""PosPrinterCategories"": " & e.Message, e)
      End Try
    End Using

  End Function

  ' Functions above to lookup values in datatables will return a null DataRow if no DataRows were found
  ' that matched the search parameters. If more than one DataRow was found then only the first DataRow
  ' is returned.

End Class
