' Reads rows of the POSKitItem table into a caller's DataSet through a family of shared overloads
' that differ only in filtering, sorting and whether they run inside a caller's transaction. Every
' overload builds the same thirteen-column SELECT. Some then append a WHERE built from
' SqlParameter names or a fixed key test, and some append an ORDER BY that CheckOrderBy must
' approve first. The query then runs through a SqlDataAdapter into the table named "POSKitItem".
' Each call runs inside a modPerformance.TraceObject, which is handed any exception before it is
' rethrown. The caller supplies the connection, and for the last six overloads also the
' transaction that belongs to it.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPOSKitItem

#Region " Methods "


  ' Accept only a comma-separated list of column names, each optionally followed by ASC or DESC
  Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
    ' The pattern allows one or more comma-separated items, each a run of word characters, bare or
    ' in square brackets, with an optional ASC or DESC in any case and surrounding whitespace. For
    ' example "[ProductCode] desc, POSKitItemQty" passes, while "ProductCode DESC;" and "[Product
    ' Code]" fail because ';' and the inner space are outside the pattern. An empty or blank
    ' string also fails because at least one name is required, and Nothing makes Regex.IsMatch
    ' throw ArgumentNullException.
    If (Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(\[\w+\]|\w+)(\s+(ASC|DESC))?\s*(,\s*(\[\w+\]|\w+)(\s+(ASC|DESC))?\s*)*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)) Then
      Throw New System.ApplicationException("Invalid sort order: " & strOrderBy)
    End If

    ' The text is returned exactly as passed, not normalised, so callers splice the caller's own
    ' string into the ORDER BY.
    Return strOrderBy
  End Function


  ' Populate a DataSet
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection)
    ' The trace object spans the whole call, catch blocks included, and is disposed only after any
    ' rethrow has left the Try.
    Using objTrace As New modPerformance.TraceObject()
      Try
        ' The column list is identical in every overload, so the "POSKitItem" DataTable has the
        ' same shape whichever method fills it.
        Dim strSQL As String = "" _
         + "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

        Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          ' This is five seconds rather than the SqlCommand default of thirty. A slower query
          ' raises a SqlException that the general handler below wraps.
          cmdCommand.CommandTimeout = 5
          Using adpAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
            ' The adapter opens a closed connection for this call and closes it afterwards, but
            ' leaves an already open one open. Rows go into the DataTable named "POSKitItem",
            ' which is created on first use. Filling the same DataSet again adds to the existing
            ' rows, or refreshes matching rows if that table has a primary key, rather than
            ' clearing it.
            adpAdapter.Fill(dsDataSet, "POSKitItem")
          End Using
        End Using
      Catch ex As System.Threading.ThreadAbortException
        ' ThreadAbortException is logged and rethrown unwrapped. The runtime re-raises it at the
        ' end of a catch block anyway, so wrapping it would not stop the abort and would only hide
        ' its type.
        objTrace.Exception(ex)

        Throw
      Catch ex As Exception
        objTrace.Exception(ex)

        ' Any other failure, such as a timeout, a missing column or an unusable connection, is
        ' logged and replaced by an ApplicationException. Its message prefixes the original text,
        ' and InnerException keeps the original for callers that need the SqlException details.
        Throw New System.ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub


  ' Populate a DataSet with optional Sort order
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection)
    Using objTrace As New modPerformance.TraceObject()
      Try
        ' CheckOrderBy runs while the string is built inside the Try. A rejected order is
        ' therefore caught below and reaches the caller wrapped, before any command is created or
        ' sent.
        Dim strSQL As String = "" _
         + "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]" _
         + " ORDER BY " & CheckOrderBy(strOrderBy)

        Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          cmdCommand.CommandTimeout = 5
          Using adpAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
            ' Rows arrive in the order given by the ORDER BY, which is also the order of rows
            ' added to the DataTable on this call.
            adpAdapter.Fill(dsDataSet, "POSKitItem")
          End Using
        End Using
      Catch ex As System.Threading.ThreadAbortException
        objTrace.Exception(ex)

        Throw
      Catch ex As Exception
        objTrace.Exception(ex)

        ' The message text matches the unsorted Fill, so the InnerException is what tells a
        ' rejected sort string apart from a database error.
        Throw New System.ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub


  ' Populate a DataSet based upon a WHERE clause
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As New modPerformance.TraceObject()
      Try
        Dim strSQL As String = "" _
         + "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

        ' Each parameter adds one equality test on the column named like the parameter without its
        ' '@'. The tests are joined with AND, so a row must satisfy every one of them.
        Dim lstrWhere As New List(Of String)
        For Each spParam As SqlParameter In aspParams
          ' The name must start with '@' because the same name serves both as the column
          ' reference, once '@' is stripped, and as the placeholder SqlClient binds the value to.
          If (Not spParam.ParameterName.StartsWith("@")) Then
            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          ' For example, parameters @POSKitID and @ProductGrade give "[POSKitID] = @POSKitID AND
          ' [ProductGrade] = @ProductGrade". Trim strips every leading and trailing '@', not just
          ' the first.
          lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
        Next

        ' With no parameters the list stays empty, no WHERE is added, and the whole table is read,
        ' the same as the parameterless Fill.
        If (lstrWhere.Count > 0) Then
          strSQL &= " WHERE " + Join(lstrWhere.ToArray(), " AND ")
        End If

        Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          cmdCommand.CommandTimeout = 5
          ' The caller's SqlParameter objects are attached as they are, carrying their own values
          ' and types. A parameter that already belongs to another command's collection makes
          ' AddRange throw ArgumentException, which the handler below wraps.
          cmdCommand.Parameters.AddRange(aspParams)

          Using adpAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
            adpAdapter.Fill(dsDataSet, "POSKitItem")
          End Using
        End Using
      Catch ex As System.Threading.ThreadAbortException
        objTrace.Exception(ex)

        Throw
      Catch ex As Exception
        objTrace.Exception(ex)

        Throw New System.ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub


  ' Populate a DataSet based upon a WHERE clause with optional sort order
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As New modPerformance.TraceObject()
      Try
        Dim strSQL As String = "" _
         + "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

        ' The WHERE is built exactly as in the unsorted parameter overload; only the ORDER BY
        ' appended afterwards differs.
        Dim lstrWhere As New List(Of String)
        For Each spParam As SqlParameter In aspParams
          If (Not spParam.ParameterName.StartsWith("@")) Then
            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
        Next

        If (lstrWhere.Count > 0) Then
          strSQL &= " WHERE " + Join(lstrWhere.ToArray(), " AND ")
        End If

        ' The ORDER BY goes after the WHERE, as SQL requires. Parameter names are checked first,
        ' so a bad name is reported before a bad sort string.
        strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

        Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          cmdCommand.CommandTimeout = 5
          ' Parameters are added only after the full text, sort clause included, has been
          ' assembled and validated.
          cmdCommand.Parameters.AddRange(aspParams)

          Using adpAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
            adpAdapter.Fill(dsDataSet, "POSKitItem")
          End Using
        End Using
      Catch ex As System.Threading.ThreadAbortException
        objTrace.Exception(ex)

        Throw
      Catch ex As Exception
        objTrace.Exception(ex)

        ' Failures from the name check, CheckOrderBy or the query itself all surface through this
        ' one wrapper.
        Throw New System.ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub


  ' Populate a DataSet using a "Like" in the WHERE clause for String values
  Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As New modPerformance.TraceObject()
      Try
        Dim strSQL As String = "" _
         + "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

        ' Conditions are built per parameter as in Fill, except that the operator depends on the
        ' value's runtime type.
        Dim lstrWhere As New List(Of String)
        For Each spParam As SqlParameter In aspParams
          If (Not spParam.ParameterName.StartsWith("@")) Then
            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          ' Only values whose runtime type is String get LIKE; numbers, Guids, dates, DBNull and
          ' Nothing all get "=". The test looks at Value, not SqlDbType, so an NVarChar parameter
          ' holding DBNull still gets "=". No wildcards are added: @ProductCode = "AB%" matches
          ' codes starting with AB, while "AB" has nothing to expand.
          If (TypeOf spParam.Value Is String) Then
            lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
          End If
        Next

        ' An empty parameter list again means no WHERE and every row.
        If (lstrWhere.Count > 0) Then
          strSQL &= " WHERE " + Join(lstrWhere.ToArray(), " AND ")
        End If

        Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          cmdCommand.CommandTimeout = 5
          ' String values are sent as parameters, so any '%' or '_' in them acts as a LIKE
          ' wildcard rather than being part of the SQL text.
          cmdCommand.Parameters.AddRange(aspParams)

          Using adpAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
            adpAdapter.Fill(dsDataSet, "POSKitItem")
          End Using
        End Using
      Catch ex As System.Threading.ThreadAbortException
        objTrace.Exception(ex)

        Throw
      Catch ex As Exception
        objTrace.Exception(ex)

        Throw New System.ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub


  ' Populate a DataSet using a "Like" in the WHERE clause for String values with optional Sort order 
  Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As New modPerformance.TraceObject()
      Try
        Dim strSQL As String = "" _
         + "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

        ' The condition list is built exactly as in FillLike, with LIKE for String values and "="
        ' for everything else.
        Dim lstrWhere As New List(Of String)
        For Each spParam As SqlParameter In aspParams
          If (Not spParam.ParameterName.StartsWith("@")) Then
            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          If (TypeOf spParam.Value Is String) Then
            lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
          End If
        Next

        If (lstrWhere.Count > 0) Then
          strSQL &= " WHERE " + Join(lstrWhere.ToArray(), " AND ")
        End If

        ' The sort is validated only after every LIKE or equality condition is assembled. Either
        ' kind of failure ends the call before the command exists.
        strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

        Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          cmdCommand.CommandTimeout = 5
          ' The same parameter objects that named the columns above now supply the values bound to
          ' those placeholders.
          cmdCommand.Parameters.AddRange(aspParams)

          Using adpAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
            adpAdapter.Fill(dsDataSet, "POSKitItem")
          End Using
        End Using
      Catch ex As System.Threading.ThreadAbortException
        objTrace.Exception(ex)

        Throw
      Catch ex As Exception
        objTrace.Exception(ex)

        Throw New System.ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub


  ' Populate a DataSet based upon the primary key
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal guidPOSKitItemID As Guid)
    Using objTrace As New modPerformance.TraceObject()
      Try
        ' The key test is fixed text with a single placeholder, so no caller-supplied name reaches
        ' the SQL in this overload.
        Dim strSQL As String = "" _
         + "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]" _
         + " WHERE [POSKitItemID] = @POSKitItemID"

        Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          cmdCommand.CommandTimeout = 5
          ' AddWithValue infers the UniqueIdentifier type from the Guid, so the server compares
          ' like types.
          cmdCommand.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)

          Using adpAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
            ' A key with no matching row is not an error; the call simply adds no rows.
            adpAdapter.Fill(dsDataSet, "POSKitItem")
          End Using
        End Using
      Catch ex As System.Threading.ThreadAbortException
        objTrace.Exception(ex)

        Throw
      Catch ex As Exception
        objTrace.Exception(ex)

        Throw New System.ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub


  ' Populate a DataSet based upon the primary key with optional Sort order
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal guidPOSKitItemID As Guid)
    Using objTrace As New modPerformance.TraceObject()
      Try
        ' An ORDER BY string is still required and validated even though the filter is a single
        ' key. A blank or invalid string throws here just as in the unfiltered FillSort.
        Dim strSQL As String = "" _
         + "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]" _
         + " WHERE [POSKitItemID] = @POSKitItemID" _
         + " ORDER BY " & CheckOrderBy(strOrderBy)

        Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          cmdCommand.CommandTimeout = 5
          ' The placeholder name must match the one in the WHERE text above, or SqlClient reports
          ' an undeclared variable.
          cmdCommand.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)

          Using adpAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
            adpAdapter.Fill(dsDataSet, "POSKitItem")
          End Using
        End Using
      Catch ex As System.Threading.ThreadAbortException
        objTrace.Exception(ex)

        Throw
      Catch ex As Exception
        objTrace.Exception(ex)

        Throw New System.ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub


  '
  ' Transaction
  '

  ' Populate a DataSet
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
    Using objTrace As New modPerformance.TraceObject()
      Try
        Dim strSQL As String = "" _
         + "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

        ' The transaction must belong to scConnection. SqlClient refuses to run a command on a
        ' connection with a pending local transaction unless the command's Transaction is that
        ' transaction, which is why these overloads exist. Since a transaction implies an open
        ' connection, the adapter leaves it open afterwards.
        Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5
          Using adpAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
            ' Reads inside the transaction see that transaction's own uncommitted changes to
            ' POSKitItem.
            adpAdapter.Fill(dsDataSet, "POSKitItem")
          End Using
        End Using
      Catch ex As System.Threading.ThreadAbortException
        objTrace.Exception(ex)

        Throw
      Catch ex As Exception
        objTrace.Exception(ex)

        ' A failure here does not roll back the transaction; the caller still owns it and decides
        ' whether to commit or roll back.
        Throw New System.ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub


  ' Populate a DataSet with optional Sort order
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
    Using objTrace As New modPerformance.TraceObject()
      Try
        Dim strSQL As String = "" _
         + "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]" _
         + " ORDER BY " & CheckOrderBy(strOrderBy)

        ' Only the transaction argument differs from the non-transaction FillSort; the text,
        ' timeout and target table are identical.
        Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5
          Using adpAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
            adpAdapter.Fill(dsDataSet, "POSKitItem")
          End Using
        End Using
      Catch ex As System.Threading.ThreadAbortException
        objTrace.Exception(ex)

        Throw
      Catch ex As Exception
        objTrace.Exception(ex)

        Throw New System.ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub


  ' Populate a DataSet based upon a WHERE clause
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As New modPerformance.TraceObject()
      Try
        Dim strSQL As String = "" _
         + "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

        ' The same name-to-column equality rule applies as in the non-transaction Fill with
        ' parameters.
        Dim lstrWhere As New List(Of String)
        For Each spParam As SqlParameter In aspParams
          If (Not spParam.ParameterName.StartsWith("@")) Then
            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
        Next

        If (lstrWhere.Count > 0) Then
          strSQL &= " WHERE " + Join(lstrWhere.ToArray(), " AND ")
        End If

        Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5
          ' Parameters are bound to a command enlisted in the caller's transaction, so filtering
          ' sees the transaction's own writes.
          cmdCommand.Parameters.AddRange(aspParams)

          Using adpAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
            adpAdapter.Fill(dsDataSet, "POSKitItem")
          End Using
        End Using
      Catch ex As System.Threading.ThreadAbortException
        objTrace.Exception(ex)

        Throw
      Catch ex As Exception
        objTrace.Exception(ex)

        ' Wrapping keeps the original SqlException as InnerException, for example when a command's
        ' transaction does not match the connection's.
        Throw New System.ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub


  ' Populate a DataSet based upon a WHERE clause with optional sort order
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As New modPerformance.TraceObject()
      Try
        Dim strSQL As String = "" _
         + "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

        ' Conditions are combined with AND exactly as in the non-transaction overload.
        Dim lstrWhere As New List(Of String)
        For Each spParam As SqlParameter In aspParams
          If (Not spParam.ParameterName.StartsWith("@")) Then
            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
        Next

        If (lstrWhere.Count > 0) Then
          strSQL &= " WHERE " + Join(lstrWhere.ToArray(), " AND ")
        End If

        ' Validation happens after the WHERE is built, as in the non-transaction version.
        strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

        Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5
          ' Each SqlParameter may be in only one command's collection, so reusing the same objects
          ' for a second call needs them freed or recreated.
          cmdCommand.Parameters.AddRange(aspParams)

          Using adpAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
            adpAdapter.Fill(dsDataSet, "POSKitItem")
          End Using
        End Using
      Catch ex As System.Threading.ThreadAbortException
        objTrace.Exception(ex)

        Throw
      Catch ex As Exception
        objTrace.Exception(ex)

        ' Every method here shares this message text, so the InnerException carries the specific
        ' cause.
        Throw New System.ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub


  ' Populate a DataSet using a "Like" in the WHERE clause for String values
  Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As New modPerformance.TraceObject()
      Try
        Dim strSQL As String = "" _
         + "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

        Dim lstrWhere As New List(Of String)
        ' The String test and the LIKE or "=" choice mirror the non-transaction FillLike.
        For Each spParam As SqlParameter In aspParams
          If (Not spParam.ParameterName.StartsWith("@")) Then
            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          ' For example, @ProductCode = "X%" with @POSKitID holding a Guid gives "[ProductCode]
          ' LIKE @ProductCode AND [POSKitID] = @POSKitID".
          If (TypeOf spParam.Value Is String) Then
            lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
          End If
        Next

        If (lstrWhere.Count > 0) Then
          strSQL &= " WHERE " + Join(lstrWhere.ToArray(), " AND ")
        End If

        Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5
          ' Parameters are attached to the transaction-bound command, so LIKE filtering sees
          ' uncommitted rows of the same transaction.
          cmdCommand.Parameters.AddRange(aspParams)

          Using adpAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
            adpAdapter.Fill(dsDataSet, "POSKitItem")
          End Using
        End Using
      Catch ex As System.Threading.ThreadAbortException
        objTrace.Exception(ex)

        Throw
      Catch ex As Exception
        objTrace.Exception(ex)

        ' The transaction state after a failure is left to the caller.
        Throw New System.ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub


  ' Populate a DataSet using a "Like" in the WHERE clause for String values with optional Sort order 
  Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As New modPerformance.TraceObject()
      Try
        Dim strSQL As String = "" _
         + "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

        ' This is the transaction counterpart of FillLikeSort; the conditions are built the same
        ' way.
        Dim lstrWhere As New List(Of String)
        For Each spParam As SqlParameter In aspParams
          If (Not spParam.ParameterName.StartsWith("@")) Then
            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          If (TypeOf spParam.Value Is String) Then
            lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
          End If
        Next

        If (lstrWhere.Count > 0) Then
          strSQL &= " WHERE " + Join(lstrWhere.ToArray(), " AND ")
        End If

        ' The order string is checked only after all conditions are built; a rejected string still
        ' aborts before execution.
        strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

        Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5
          ' The parameters are bound after validation, so a rejected sort leaves them unattached
          ' to any command.
          cmdCommand.Parameters.AddRange(aspParams)

          Using adpAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
            ' Rows are added to "POSKitItem" in the requested order, within the caller's
            ' transaction.
            adpAdapter.Fill(dsDataSet, "POSKitItem")
          End Using
        End Using
      Catch ex As System.Threading.ThreadAbortException
        objTrace.Exception(ex)

        Throw
      Catch ex As Exception
        objTrace.Exception(ex)

        ' This is the last wrapper in the family; like the others, it keeps the original exception
        ' as InnerException.
        Throw New System.ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

#End Region

End Class
