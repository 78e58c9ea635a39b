' Loads rows of the Operator table into a DataSet table named "Operator" through overloads of
' Fill, FillSort, FillLike and FillLikeSort that differ only in how the query is scoped. Every
' overload selects the same eleven columns. The overloads also differ in whether they open their
' own connection from g_strConnectionString or use the caller's, whether they join the caller's
' SqlTransaction, and whether rows are filtered by operator code, by equality on caller-supplied
' parameters, or by LIKE on string parameters. The Sort variants append an ORDER BY clause that
' first passes CheckOrderBy. Each method then runs SqlDataAdapter.Fill inside a TraceObject scope.
' It traces and rethrows thread aborts unchanged, and traces and wraps every other failure in an
' ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOperator


#Region " Private Declares "

  ''' <summary>
  ''' Returns the clause as given or throws. Nothing or an empty string gives (SELECT NULL), a sort
  ''' in no set order.
  ''' </summary>
  Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
    ' Returning a constant expression keeps " ORDER BY " & CheckOrderBy(...) valid SQL for every
    ' caller. Without it, an empty argument would leave a dangling ORDER BY and fail on the
    ' server.
    If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
    ' Only comma-separated column names, each optionally bracketed or dotted and followed by ASC or
    ' DESC, pass. A column name that does not exist is appended after ORDER BY unchanged and fails
    ' only when the server runs the query.
    If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
      ' Every caller calls this inside its own Try, so the caller's general catch traces this
      ' exception and wraps it again. The caller then sees the "clsDbOperator.Fill: Error
      ' retrieving data..." prefix followed by this text.
      Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
    End If
    ' The accepted text is spliced in exactly as given, with no quoting or case change. For
    ' example, "[fldOperatorName] DESC" produces "... ORDER BY [fldOperatorName] DESC".
    Return strOrderBy
  End Function

#End Region

#Region " Operator ""Property"" Methods "

  ''' <summary>
  ''' Opens and owns its own connection and returns the rows whose fldOperatorCode equals the given
  ''' code. Because nothing is sorted, the server chooses the row order if several rows share the
  ''' code.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                         ByVal shtfldOperatorCode As Short)
    ' TraceObject is disposed at End Using on the success path and on both catch paths. Its scope
    ' therefore closes even when an exception leaves the Try.
    Using objTrace As TraceObject = New TraceObject()
      Try
        ' Get parameterised SQL statement.  (Use PrimaryKey=True if dataset will be saved.)
        Dim strSQL As String = _
              "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]" & " WHERE [fldOperatorCode] = @fldOperatorCode"

        ' Open connection.
        Using scConnection As New SqlConnection(g_strConnectionString)
          ' The connection is opened before Fill, so the adapter finds it open and leaves it open;
          ' the Close below and End Using release it. A bad connection string or an unreachable
          ' server throws here and is wrapped by the general catch.
          scConnection.Open()

          ' Construct command and add parameters.
          Using scCommand As New SqlCommand(strSQL, scConnection)
            ' The 60 seconds apply to running this SELECT and reading it, twice SqlCommand's
            ' default of 30. Opening the connection is governed by the connection string's own
            ' timeout instead.
            scCommand.CommandTimeout = 60
            ' AddWithValue infers SqlDbType.SmallInt from the Short. The name must match
            ' @fldOperatorCode in the SQL text exactly, or the server reports an undeclared
            ' variable.
            scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

            ' Fill dataset.
            Using sdaDataAdapter As New SqlDataAdapter(scCommand)
              ' Fill creates the "Operator" table with the selected columns if it is absent,
              ' otherwise it adds to the existing one. When that table has no primary key, calling
              ' twice appends the same rows twice rather than replacing them.
              sdaDataAdapter.Fill(dsDataSet, "Operator")
            End Using
          End Using

          ' Close connection.
          scConnection.Close()
        End Using

      Catch ThreadAbortException As System.Threading.ThreadAbortException
        ' This catch must stay ahead of the Catch As Exception below, which would otherwise take
        ' the abort. The bare Throw keeps the original type and stack, so the abort is not
        ' reported as a data error.
        objTrace.Exception(ThreadAbortException)
        Throw

      Catch Exception As Exception
        objTrace.Exception(Exception)
        ' The inner exception keeps the original, for example a SqlException with its error
        ' number. The message only prefixes the table name to the original text.
        Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & Exception.Message, Exception)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Same query as the code-only Fill above plus an ORDER BY. The sort only affects the result when
  ''' more than one row shares the code.
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                        ByVal strOrderBy As String, _
                        ByVal shtfldOperatorCode As Short)
    Using objTrace As TraceObject = New TraceObject()
      Try
        ' Get parameterised SQL statement.  (Use PrimaryKey=True if dataset will be saved.)
        Dim strSQL As String = _
              "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]" & " WHERE [fldOperatorCode] = @fldOperatorCode" & " ORDER BY " & CheckOrderBy(strOrderBy)

        ' Open connection.
        Using scConnection As New SqlConnection(g_strConnectionString)
          ' strSQL is built before this Using, so CheckOrderBy has already run. A rejected clause
          ' therefore throws before any connection is opened.
          scConnection.Open()

          ' Construct command and add parameters.
          Using scCommand As New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 60
            ' Only the code travels as a parameter; the sort text is part of the SQL itself, which
            ' is why it must pass CheckOrderBy.
            scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

            ' Fill dataset.
            Using sdaDataAdapter As New SqlDataAdapter(scCommand)
              ' New rows follow any rows already in the table. The server's order is therefore the
              ' table's order only when the table was absent or empty.
              sdaDataAdapter.Fill(dsDataSet, "Operator")
            End Using
          End Using

          ' Close connection.
          scConnection.Close()
        End Using

      Catch ThreadAbortException As System.Threading.ThreadAbortException
        objTrace.Exception(ThreadAbortException)
        ' Thread aborts pass through untouched here as in every overload; only the trace call sees
        ' them.
        Throw

      Catch Exception As Exception
        objTrace.Exception(Exception)
        ' Failures from CheckOrderBy also arrive here, so an invalid sort clause reaches the
        ' caller wrapped twice.
        Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & Exception.Message, Exception)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Reads every row of Operator over the caller's connection, which is neither opened, closed nor
  ''' disposed here. SqlDataAdapter.Fill opens a closed connection and closes it again afterwards,
  ''' and leaves an already open one open.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                         ByVal scConnection As SqlConnection)
    Using objTrace As TraceObject = New TraceObject()
      Try
        ' Get parameterised SQL statement.  (Use PrimaryKey=True if dataset will be saved.)
        Dim strSQL As String = _
              "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

        ' Construct command.
        Using scCommand As New SqlCommand(strSQL, scConnection)
          ' No transaction is attached. If the caller's connection has a pending local
          ' transaction, execution throws InvalidOperationException, so use the SqlTransaction
          ' overloads for that case.
          scCommand.CommandTimeout = 60

          ' Fill dataset.
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            ' With no WHERE clause, the DataSet receives the whole table in one pass.
            sdaDataAdapter.Fill(dsDataSet, "Operator")
          End Using
        End Using

      Catch ThreadAbortException As System.Threading.ThreadAbortException
        objTrace.Exception(ThreadAbortException)
        Throw

      Catch Exception As Exception
        objTrace.Exception(Exception)
        Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & Exception.Message, Exception)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Reads every row of Operator over the caller's connection, sorted by the checked clause. A
  ''' missing clause sorts by (SELECT NULL), which leaves the order to the server.
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlConnection)
    Using objTrace As TraceObject = New TraceObject()
      Try
        ' Get parameterised SQL statement.  (Use PrimaryKey=True if dataset will be saved.)
        Dim strSQL As String = _
              "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]" & " ORDER BY " & CheckOrderBy(strOrderBy)

        ' Construct command.
        Using scCommand As New SqlCommand(strSQL, scConnection)
          ' CheckOrderBy ran while strSQL was built, so an invalid clause throws before this
          ' command is created and the caller's connection is never touched.
          scCommand.CommandTimeout = 60

          ' Fill dataset.
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            sdaDataAdapter.Fill(dsDataSet, "Operator")
          End Using
        End Using

      Catch ThreadAbortException As System.Threading.ThreadAbortException
        objTrace.Exception(ThreadAbortException)
        Throw

      Catch Exception As Exception
        objTrace.Exception(Exception)
        Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & Exception.Message, Exception)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Builds an equality filter from the caller's parameters. Each parameter name, without its '@',
  ''' is also the column it filters, so the names must match Operator column names.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                         ByVal scConnection As SqlConnection, _
                         ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As TraceObject = New TraceObject()
      Try
        ' Get parameterised SQL statement.  (Use PrimaryKey=True if dataset will be saved.)
        Dim strSQL As String = _
              "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

        ' Build query.
        Dim aList As New List(Of String)
        ' An empty ParamArray skips the loop and adds no WHERE, so every row is returned, just as
        ' in the two-argument Fill.
        For Each sqlParam As SqlParameter In aspParams
          ' Without the '@' the generated text would read "[x] = x", a condition that compares a
          ' column with itself. Such names are rejected before any SQL runs.
          If Not sqlParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
          End If
          ' Trim removes '@' from both ends, so "@fldOperatorActive" becomes "[fldOperatorActive]
          ' = @fldOperatorActive". A name that is not a column only fails when the server runs the
          ' query.
          aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParam.ParameterName)
        Next
        If aList.Count > 0 Then
          ' Conditions are joined with AND in the order the parameters were passed. For example,
          ' @fldOperatorActive and @fldOperatorMaster give "... WHERE [fldOperatorActive] =
          ' @fldOperatorActive AND [fldOperatorMaster] = @fldOperatorMaster". No OR combination
          ' can be built.
          strSQL &= " WHERE " & Join(aList.ToArray(), " AND ")
        End If

        ' Construct command and add parameters.
        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 60
          ' The caller's own SqlParameter objects are attached, so their values, types and sizes
          ' reach the server as set. A caller who needs a specific SqlDbType sets it before
          ' calling.
          scCommand.Parameters.AddRange(aspParams)

          ' Fill dataset.
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            ' Matching rows are added to "Operator" under the same rules as the other overloads.
            ' No match adds no rows.
            sdaDataAdapter.Fill(dsDataSet, "Operator")
          End Using
        End Using

      Catch ThreadAbortException As System.Threading.ThreadAbortException
        objTrace.Exception(ThreadAbortException)
        Throw

      Catch Exception As Exception
        objTrace.Exception(Exception)
        ' Parameter-name failures, thrown inside the Try, are also traced and wrapped here.
        Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & Exception.Message, Exception)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Equality filter plus sort over the caller's connection. The WHERE text is completed before
  ''' ORDER BY is appended, which is the clause order SQL requires.
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlConnection, _
                        ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As TraceObject = New TraceObject()
      Try
        ' Get parameterised SQL statement.  (Use PrimaryKey=True if dataset will be saved.)
        Dim strSQL As String = _
              "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

        ' Build query.
        Dim aList As New List(Of String)
        For Each sqlParam As SqlParameter In aspParams
          If Not sqlParam.ParameterName.StartsWith("@") Then
            ' The check runs per parameter in order, so the first badly named parameter stops the
            ' call and later ones are not examined.
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
          End If
          aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParam.ParameterName)
        Next
        If aList.Count > 0 Then
          ' The WHERE, if any, must be complete here, because the ORDER BY added next has to come
          ' after it.
          strSQL &= " WHERE " & Join(aList.ToArray(), " AND ")
        End If

        ' Add ordering.
        strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

        ' Construct command and add parameters.
        Using scCommand As New SqlCommand(strSQL, scConnection)
          ' Both the parameter names and the sort clause have been checked by now, so either
          ' failure throws before the command exists.
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)

          ' Fill dataset.
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            ' The sorted rows follow any rows already in "Operator".
            sdaDataAdapter.Fill(dsDataSet, "Operator")
          End Using
        End Using

      Catch ThreadAbortException As System.Threading.ThreadAbortException
        objTrace.Exception(ThreadAbortException)
        Throw

      Catch Exception As Exception
        objTrace.Exception(Exception)
        Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & Exception.Message, Exception)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Like the parameter Fill, but string values are matched with LIKE and all other values with
  ''' equality. The choice is made per parameter, so one call can mix both kinds.
  ''' </summary>
  Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, _
                         ByVal scConnection As SqlConnection, _
                         ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As TraceObject = New TraceObject()
      Try
        ' Get parameterised SQL statement.  (Use PrimaryKey=True if dataset will be saved.)
        Dim strSQL As String = _
              "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

        ' Build query.
        Dim aList As New List(Of String)
        For Each sqlParam As SqlParameter In aspParams
          If Not sqlParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
          End If
          ' The test looks at the Value, not at SqlDbType. A Nothing or DBNull value is not a
          ' String and so takes the "=" branch.
          If TypeOf sqlParam.Value Is String Then
            ' No wildcards are added; the caller puts % or _ in the value. For example, Value
            ' "Sm%" on @fldOperatorName gives "[fldOperatorName] LIKE @fldOperatorName" and
            ' matches names beginning "Sm".
            aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sqlParam.ParameterName)
          Else
            ' Numbers, booleans and other non-string values are compared exactly, as in Fill.
            aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParam.ParameterName)
          End If
        Next
        If aList.Count > 0 Then
          strSQL &= " WHERE " & Join(aList.ToArray(), " AND ")
        End If

        ' Construct command and add parameters.
        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 60
          ' The parameter values are sent unchanged, so the wildcard pattern reaches the server
          ' exactly as the caller wrote it.
          scCommand.Parameters.AddRange(aspParams)

          ' Fill dataset.
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            sdaDataAdapter.Fill(dsDataSet, "Operator")
          End Using
        End Using

      Catch ThreadAbortException As System.Threading.ThreadAbortException
        objTrace.Exception(ThreadAbortException)
        Throw

      Catch Exception As Exception
        objTrace.Exception(Exception)
        Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & Exception.Message, Exception)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' FillLike with an ORDER BY, over the caller's connection and without a transaction.
  ''' </summary>
  Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlConnection, _
                        ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As TraceObject = New TraceObject()
      Try
        ' Get parameterised SQL statement.  (Use PrimaryKey=True if dataset will be saved.)
        Dim strSQL As String = _
              "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

        ' Build query.
        Dim aList As New List(Of String)
        For Each sqlParam As SqlParameter In aspParams
          If Not sqlParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
          End If
          ' The same per-value choice as FillLike: a String value gives LIKE, anything else gives
          ' "=".
          If TypeOf sqlParam.Value Is String Then
            aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sqlParam.ParameterName)
          Else
            aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParam.ParameterName)
          End If
        Next
        If aList.Count > 0 Then
          strSQL &= " WHERE " & Join(aList.ToArray(), " AND ")
        End If

        ' Add ordering.
        strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

        ' Construct command and add parameters.
        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 60
          ' The finished SQL now holds, in order, the column list, the optional WHERE and the
          ' ORDER BY.
          scCommand.Parameters.AddRange(aspParams)

          ' Fill dataset.
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            sdaDataAdapter.Fill(dsDataSet, "Operator")
          End Using
        End Using

      Catch ThreadAbortException As System.Threading.ThreadAbortException
        objTrace.Exception(ThreadAbortException)
        Throw

      Catch Exception As Exception
        objTrace.Exception(Exception)
        Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & Exception.Message, Exception)
      End Try
    End Using
  End Sub


  ''' <summary>
  ''' Code filter over the caller's connection. The connection's open or closed state is left as the
  ''' caller had it, because Fill restores a closed connection after use.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                         ByVal scConnection As SqlConnection, _
                         ByVal shtfldOperatorCode As Short)
    Using objTrace As TraceObject = New TraceObject()
      Try
        ' Get parameterised SQL statement.  (Use PrimaryKey=True if dataset will be saved.)
        Dim strSQL As String = _
              "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]" & " WHERE [fldOperatorCode] = @fldOperatorCode"

        ' Construct command and add parameters.
        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 60
          ' The parameter name here and in the SQL text must agree; both are fixed in this method,
          ' not taken from the caller.
          scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

          ' Fill dataset.
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            sdaDataAdapter.Fill(dsDataSet, "Operator")
          End Using
        End Using

      Catch ThreadAbortException As System.Threading.ThreadAbortException
        objTrace.Exception(ThreadAbortException)
        Throw

      Catch Exception As Exception
        objTrace.Exception(Exception)
        Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & Exception.Message, Exception)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Code filter with a sort over the caller's connection; the sort clause is checked while strSQL
  ''' is built.
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlConnection, _
                        ByVal shtfldOperatorCode As Short)
    Using objTrace As TraceObject = New TraceObject()
      Try
        ' Get parameterised SQL statement.  (Use PrimaryKey=True if dataset will be saved.)
        Dim strSQL As String = _
              "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]" & " WHERE [fldOperatorCode] = @fldOperatorCode" & " ORDER BY " & CheckOrderBy(strOrderBy)

        ' Construct command and add parameters.
        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 60
          ' Only the code is bound; the checked sort text is already embedded in strSQL.
          scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

          ' Fill dataset.
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            sdaDataAdapter.Fill(dsDataSet, "Operator")
          End Using
        End Using

      Catch ThreadAbortException As System.Threading.ThreadAbortException
        objTrace.Exception(ThreadAbortException)
        Throw

      Catch Exception As Exception
        objTrace.Exception(Exception)
        Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & Exception.Message, Exception)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Reads every row within the caller's transaction, so rows the transaction has changed but not
  ''' committed are visible. The transaction must belong to scConnection, or execution throws.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                         ByVal scConnection As SqlConnection, _
                         ByVal stTransaction As SqlTransaction)
    Using objTrace As TraceObject = New TraceObject()
      Try
        ' Get parameterised SQL statement.  (Use PrimaryKey=True if dataset will be saved.)
        Dim strSQL As String = _
              "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

        ' Construct command.
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 60

          ' Fill dataset.
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            ' Neither the transaction nor the connection is committed, rolled back or closed here;
            ' both stay with the caller.
            sdaDataAdapter.Fill(dsDataSet, "Operator")
          End Using
        End Using

      Catch ThreadAbortException As System.Threading.ThreadAbortException
        objTrace.Exception(ThreadAbortException)
        Throw

      Catch Exception As Exception
        objTrace.Exception(Exception)
        Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & Exception.Message, Exception)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' All rows within the caller's transaction, ordered by the checked clause.
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlConnection, _
                        ByVal stTransaction As SqlTransaction)
    Using objTrace As TraceObject = New TraceObject()
      Try
        ' Get parameterised SQL statement.  (Use PrimaryKey=True if dataset will be saved.)
        Dim strSQL As String = _
              "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]" & " ORDER BY " & CheckOrderBy(strOrderBy)

        ' Construct command.
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          ' The timeout covers this read only; a lock held by another transaction can make the
          ' read wait until the 60 seconds run out, and the resulting error is wrapped below.
          scCommand.CommandTimeout = 60

          ' Fill dataset.
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            sdaDataAdapter.Fill(dsDataSet, "Operator")
          End Using
        End Using

      Catch ThreadAbortException As System.Threading.ThreadAbortException
        objTrace.Exception(ThreadAbortException)
        Throw

      Catch Exception As Exception
        objTrace.Exception(Exception)
        Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & Exception.Message, Exception)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Equality filter from the parameters, run inside the caller's transaction. It builds the same
  ''' WHERE as the non-transactional parameter Fill.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                         ByVal scConnection As SqlConnection, _
                         ByVal stTransaction As SqlTransaction, _
                         ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As TraceObject = New TraceObject()
      Try
        ' Get parameterised SQL statement.  (Use PrimaryKey=True if dataset will be saved.)
        Dim strSQL As String = _
              "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

        ' Build query.
        Dim aList As New List(Of String)
        For Each sqlParam As SqlParameter In aspParams
          If Not sqlParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
          End If
          ' The same mapping as elsewhere: each "@name" becomes "[name] = @name".
          aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParam.ParameterName)
        Next
        If aList.Count > 0 Then
          strSQL &= " WHERE " & Join(aList.ToArray(), " AND ")
        End If

        ' Construct command and add parameters.
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          ' The parameters are sent with the command inside the caller's transaction.
          scCommand.Parameters.AddRange(aspParams)

          ' Fill dataset.
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            sdaDataAdapter.Fill(dsDataSet, "Operator")
          End Using
        End Using

      Catch ThreadAbortException As System.Threading.ThreadAbortException
        objTrace.Exception(ThreadAbortException)
        Throw

      Catch Exception As Exception
        objTrace.Exception(Exception)
        Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & Exception.Message, Exception)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Equality filter plus sort within the caller's transaction; WHERE is built first, then ORDER
  ''' BY.
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlConnection, _
                        ByVal stTransaction As SqlTransaction, _
                        ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As TraceObject = New TraceObject()
      Try
        ' Get parameterised SQL statement.  (Use PrimaryKey=True if dataset will be saved.)
        Dim strSQL As String = _
              "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

        ' Build query.
        Dim aList As New List(Of String)
        For Each sqlParam As SqlParameter In aspParams
          If Not sqlParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
          End If
          aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParam.ParameterName)
        Next
        If aList.Count > 0 Then
          strSQL &= " WHERE " & Join(aList.ToArray(), " AND ")
        End If

        ' Add ordering.
        strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

        ' Construct command and add parameters.
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          ' Both checks, names and sort, have passed before the command joins the transaction, so
          ' a rejected input never runs any SQL in it.
          scCommand.Parameters.AddRange(aspParams)

          ' Fill dataset.
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            sdaDataAdapter.Fill(dsDataSet, "Operator")
          End Using
        End Using

      Catch ThreadAbortException As System.Threading.ThreadAbortException
        objTrace.Exception(ThreadAbortException)
        Throw

      Catch Exception As Exception
        objTrace.Exception(Exception)
        Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & Exception.Message, Exception)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' LIKE-or-equality filter run inside the caller's transaction. It follows the same per-value
  ''' rule as FillLike.
  ''' </summary>
  Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, _
                             ByVal scConnection As SqlConnection, _
                             ByVal stTransaction As SqlTransaction, _
                             ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As TraceObject = New TraceObject()
      Try
        ' Get parameterised SQL statement.  (Use PrimaryKey=True if dataset will be saved.)
        Dim strSQL As String = _
              "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

        ' Build query.
        Dim aList As New List(Of String)
        For Each sqlParam As SqlParameter In aspParams
          If Not sqlParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
          End If
          ' A String value gives LIKE with the caller's own wildcards. Nothing, DBNull and
          ' non-string values give "=".
          If TypeOf sqlParam.Value Is String Then
            aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sqlParam.ParameterName)
          Else
            aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParam.ParameterName)
          End If
        Next
        If aList.Count > 0 Then
          strSQL &= " WHERE " & Join(aList.ToArray(), " AND ")
        End If

        ' Construct command and add parameters.
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)

          ' Fill dataset.
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)
            ' Rows read inside the transaction, including its own uncommitted changes, are added
            ' to "Operator".
            sdaDataAdapter.Fill(dsDataSet, "Operator")
          End Using
        End Using

      Catch ThreadAbortException As System.Threading.ThreadAbortException
        objTrace.Exception(ThreadAbortException)
        Throw

      Catch Exception As Exception
        objTrace.Exception(Exception)
        ' As in every overload, failures are traced and then wrapped with the original kept as the
        ' inner exception.
        Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & Exception.Message, Exception)
      End Try
    End Using
  End Sub

#End Region


End Class
