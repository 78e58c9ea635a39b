Partial Public NotInheritable Class clsDbPosMarkdownBarcodes

#Region "Methods"

#Region "Fill methods"

  ''' <summary>Fill a DataSet with PosMarkdownBarcodes rows</summary>
  ''' <param name="dsDataSet">DataSet object to fill with rows</param>
  Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, intID As Integer)
    ' This is the only overload that opens its own connection from g_strConnectionString. The
    ' connection is disposed on exit, so no caller transaction takes part in this read.
    Using objTrace As New TraceObject
      Try
        ' strOrderBy goes into the SQL text unchanged and must be a complete ORDER BY list, such
        ' as "[Barcode] ASC".
        Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] WHERE " & "[ID] = @ID" & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        ' Connect to the Database and get a connection.
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
            ' Allow a 1 minute query.
            scCommand.CommandTimeout = 60
            ' AddWithValue infers an int parameter from intID. An ID with no matching row adds no
            ' rows and is not an error.
            scCommand.Parameters.AddWithValue("@ID", intID)
            ' Fill the DataSet
            Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
              ' Rows are added to the "PosMarkdownBarcodes" table, which is created if absent.
              ' Existing rows are not cleared, so refilling a table that has no primary key
              ' duplicates them.
              sdaSqlDataAdapter.Fill(dsDataSet, "PosMarkdownBarcodes")
            End Using
          End Using
          ' Close dbo.Connection before any possible errors can arise, so as little as possible time is wasted
          ' with the SQL database connection.
          scConnection.Close()
        End Using
      Catch threadEx As Threading.ThreadAbortException
        ' This is rethrown unwrapped so callers still see a ThreadAbortException rather than the
        ' ApplicationException below.
        objTrace.Exception(threadEx)
        ' Allow this, otherwise some methods get screwed up
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        ' Any other failure, including a SQL error or a bad parameter name, reaches the caller as
        ' ApplicationException with the original kept as InnerException.
        Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>Fills a DataTable</summary>
  ''' <param name="dsDataSet">DataSet to populate.</param>
  ''' <param name="scConnection">SqlConnection object used to connect to the database.</param>
  Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlClient.SqlConnection)
    ' The connection may be open or closed. Fill opens a closed one and closes it again, and
    ' leaves an open one open. No transaction is assigned here, so if the connection has a pending
    ' transaction the command fails; use the stTransaction overload instead.
    Using objTrace As New TraceObject
      Try
        Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
        ' Use base class' connection and transaction
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          ' Allow a 1 minute query.
          scCommand.CommandTimeout = 60
          ' Fill the DataSet
          Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
            sdaSqlDataAdapter.Fill(dsDataSet, "PosMarkdownBarcodes")
          End Using
        End Using
      Catch threadEx As Threading.ThreadAbortException
        objTrace.Exception(threadEx)
        ' Allow this, otherwise some methods get screwed up
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>Fills a DataTable</summary>
  ''' <param name="dsDataSet">DataSet to populate.</param>
  ''' <param name="scConnection">SqlConnection object used to connect to the database.</param>
  Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlClient.SqlConnection)
    ' The connection rules are those of Fill without parameters, and strOrderBy follows the rules
    ' of the first FillSort.
    Using objTrace As New TraceObject
      Try
        Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        ' Use base class' connection and transaction
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          ' Allow a 1 minute query.
          scCommand.CommandTimeout = 60
          ' Fill the DataSet
          Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
            sdaSqlDataAdapter.Fill(dsDataSet, "PosMarkdownBarcodes")
          End Using
        End Using
      Catch threadEx As Threading.ThreadAbortException
        objTrace.Exception(threadEx)
        ' Allow this, otherwise some methods get screwed up
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>Fills a DataSet</summary>
  ''' <param name="dsDataSet">DataSet to populate.</param>
  ''' <param name="scConnection">SqlConnection object used to connect to the database.</param>
  ''' <param name="aspParams">Substitution Parameters.</param>
  Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter)
    ' Each parameter becomes one equality test on the column of the same name, joined with AND.
    ' For @Barcode and @Enabled the query ends "WHERE [Barcode] = @Barcode AND [Enabled] =
    ' @Enabled". With no parameters there is no WHERE clause and every row is read. The passed
    ' SqlParameter objects are added to this command's collection, so pass new objects for each
    ' call.
    Using objTrace As New TraceObject
      Try
        Dim aslConditions As New List(Of String)
        Dim strSQL As String = "SELECT " & _
                               "[ID], [Barcode], [Amount], [Enabled] " & _
                               "FROM [PosMarkdownBarcodes]"
        For Each spParam As SqlClient.SqlParameter In aspParams
          ' The name doubles as the column name. Without the "@", the condition would read
          ' "[Barcode] = Barcode" and compare the column with itself instead of with the value.
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' Trim removes "@" from both ends, so "@Amount" gives "[Amount] = @Amount". A name that
          ' is not a column fails at execution with an invalid column error.
          aslConditions.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
        Next
        ' With an empty list no WHERE is added; "WHERE" followed by nothing would be invalid SQL.
        If aslConditions.Count > 0 Then
          strSQL &= " WHERE " & Join(aslConditions.ToArray(), " AND ")
        End If
        ' Use base class' connection and transaction
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          ' Allow a 1 minute query.
          scCommand.CommandTimeout = 60
          ' Add the parameters.
          scCommand.Parameters.AddRange(aspParams)
          ' Fill the DataSet
          Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
            sdaSqlDataAdapter.Fill(dsDataSet, "PosMarkdownBarcodes")
          End Using
        End Using
      Catch threadEx As Threading.ThreadAbortException
        objTrace.Exception(threadEx)
        ' Allow this, otherwise some methods get screwed up
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>Fills a DataSet</summary>
  ''' <param name="dsDataSet">DataSet to populate.</param>
  ''' <param name="scConnection">SqlConnection object used to connect to the database.</param>
  ''' <param name="aspParams">Substitution Parameters.</param>
  Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter)
    ' This works as Fill with parameters, followed by an ORDER BY built from strOrderBy.
    Using objTrace As New TraceObject
      Try
        Dim aslConditions As New List(Of String)
        Dim strSQL As String = "SELECT " & _
                               "[ID], [Barcode], [Amount], [Enabled] " & _
                               "FROM [PosMarkdownBarcodes]"
        For Each spParam As SqlClient.SqlParameter In aspParams
          ' The check runs before any SQL is sent, so one bad name rejects the whole call.
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          aslConditions.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
        Next
        If aslConditions.Count > 0 Then
          strSQL &= " WHERE " & Join(aslConditions.ToArray(), " AND ")
        End If
        ' This is appended after the WHERE clause; reversing the two steps would produce invalid
        ' SQL.
        strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        ' Use base class' connection and transaction
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          ' Allow a 1 minute query.
          scCommand.CommandTimeout = 60
          ' Add the parameters.
          scCommand.Parameters.AddRange(aspParams)
          ' Fill the DataSet
          Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
            sdaSqlDataAdapter.Fill(dsDataSet, "PosMarkdownBarcodes")
          End Using
        End Using
      Catch threadEx As Threading.ThreadAbortException
        objTrace.Exception(threadEx)
        ' Allow this, otherwise some methods get screwed up
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>Fills a DataSet</summary>
  ''' <param name="dsDataSet">DataSet to populate.</param>
  ''' <param name="scConnection">SqlConnection object used to connect to the database.</param>
  ''' <param name="aspParams">Substitution Parameters.</param>
  ''' <remarks>"String" parameters are used in a "LIKE" statement.</remarks>
  Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter)
    ' String values are matched with LIKE, so the caller supplies any wildcards. For example,
    ' "@Barcode" = "200%" matches barcodes starting with 200, while "200" matches only that exact
    ' text. Other values, such as numbers and booleans, use "=".
    Using objTrace As New TraceObject
      Try
        Dim aslConditions As New List(Of String)
        Dim strSQL As String = "SELECT " & _
                               "[ID], [Barcode], [Amount], [Enabled] " & _
                               "FROM [PosMarkdownBarcodes]"
        For Each spParam As SqlClient.SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' The choice depends on the runtime type of Value, not on SqlDbType, so a number passed
          ' as a string is compared with LIKE. In a string value, "_" and "[" act as LIKE pattern
          ' characters.
          If TypeOf spParam.Value Is String Then
            aslConditions.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] LIKE ", spParam.ParameterName))
          Else
            aslConditions.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
          End If
        Next
        If aslConditions.Count > 0 Then
          strSQL &= " WHERE " & Join(aslConditions.ToArray(), " AND ")
        End If
        ' Use base class' connection and transaction
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          ' Allow a 1 minute query.
          scCommand.CommandTimeout = 60
          ' Add the parameters.
          scCommand.Parameters.AddRange(aspParams)
          ' Fill the DataSet
          Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
            sdaSqlDataAdapter.Fill(dsDataSet, "PosMarkdownBarcodes")
          End Using
        End Using
      Catch threadEx As Threading.ThreadAbortException
        objTrace.Exception(threadEx)
        ' Allow this, otherwise some methods get screwed up
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>Fills a DataSet</summary>
  ''' <param name="dsDataSet">DataSet to populate.</param>
  ''' <param name="scConnection">SqlConnection object used to connect to the database.</param>
  ''' <param name="aspParams">Substitution Parameters.</param>
  ''' <remarks>"String" parameters are used in a "LIKE" statement.</remarks>
  Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter)
    ' This works as FillLike, followed by an ORDER BY built from strOrderBy.
    Using objTrace As New TraceObject
      Try
        Dim aslConditions As New List(Of String)
        Dim strSQL As String = "SELECT " & _
                               "[ID], [Barcode], [Amount], [Enabled] " & _
                               "FROM [PosMarkdownBarcodes]"
        For Each spParam As SqlClient.SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          If TypeOf spParam.Value Is String Then
            aslConditions.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] LIKE ", spParam.ParameterName))
          Else
            aslConditions.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
          End If
        Next
        If aslConditions.Count > 0 Then
          strSQL &= " WHERE " & Join(aslConditions.ToArray(), " AND ")
        End If
        ' ORDER BY must come after every LIKE and "=" condition.
        strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        ' Use base class' connection and transaction
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          ' Allow a 1 minute query.
          scCommand.CommandTimeout = 60
          ' Add the parameters.
          scCommand.Parameters.AddRange(aspParams)
          ' Fill the DataSet
          Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
            sdaSqlDataAdapter.Fill(dsDataSet, "PosMarkdownBarcodes")
          End Using
        End Using
      Catch threadEx As Threading.ThreadAbortException
        objTrace.Exception(threadEx)
        ' Allow this, otherwise some methods get screwed up
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>Fills a DataSet with PosMarkdownBarcodes rows</summary>
  ''' <param name="dsDataSet">DataSet object to fill with rows</param>
  ''' <param name="scConnection">SqlConnection object used to connect to the database.</param>
  Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlClient.SqlConnection, intID As Integer)
    ' This reads one ID on the caller's connection without a transaction. The connection rules of
    ' Fill without parameters apply.
    Using objTrace As New TraceObject
      Try
        Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] WHERE " & "[ID] = @ID"
        ' Use base class' m_scConnection and m_stTransaction objects for the Selection.
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          ' Allow a 1 minute query.
          scCommand.CommandTimeout = 60
          ' The name "@ID" must match the placeholder in strSQL exactly.
          scCommand.Parameters.AddWithValue("@ID", intID)
          ' Fill the DataSet
          Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
            sdaSqlDataAdapter.Fill(dsDataSet, "PosMarkdownBarcodes")
          End Using
        End Using
      Catch threadEx As Threading.ThreadAbortException
        objTrace.Exception(threadEx)
        ' Allow this, otherwise some methods get screwed up
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>Fills a DataSet with PosMarkdownBarcodes rows</summary>
  ''' <param name="dsDataSet">DataSet object to fill with rows</param>
  ''' <param name="scConnection">SqlConnection object used to connect to the database.</param>
  Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlClient.SqlConnection, intID As Integer)
    ' This reads one ID with ordering on the caller's connection. The rules for strOrderBy and for
    ' the connection are those of the overloads above.
    Using objTrace As New TraceObject
      Try
        Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] WHERE " & "[ID] = @ID" & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        ' Use base class' connection and transaction
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          ' Allow a 1 minute query.
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddWithValue("@ID", intID)
          ' Fill the DataSet
          Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
            sdaSqlDataAdapter.Fill(dsDataSet, "PosMarkdownBarcodes")
          End Using
        End Using
      Catch threadEx As Threading.ThreadAbortException
        objTrace.Exception(threadEx)
        ' Allow this, otherwise some methods get screwed up
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>Fills a DataTable</summary>
  ''' <param name="dsDataSet">DataSet to populate.</param>
  ''' <param name="scConnection">SqlConnection object used to connect to the database.</param>
  ''' <param name="stTransaction">SqlTransaction object used when committing or rolling back.</param>
  Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
    ' The command is enlisted in stTransaction, which must belong to scConnection on an open
    ' connection. The read then sees that transaction's uncommitted changes.
    Using objTrace As New TraceObject
      Try
        Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
        ' Use base class' connection and transaction
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          ' Allow a 1 minute query.
          scCommand.CommandTimeout = 60
          ' Fill the DataSet
          Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
            sdaSqlDataAdapter.Fill(dsDataSet, "PosMarkdownBarcodes")
          End Using
        End Using
      Catch threadEx As Threading.ThreadAbortException
        objTrace.Exception(threadEx)
        ' Allow this, otherwise some methods get screwed up
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>Fills a DataTable</summary>
  ''' <param name="dsDataSet">DataSet to populate.</param>
  ''' <param name="scConnection">SqlConnection object used to connect to the database.</param>
  ''' <param name="stTransaction">SqlTransaction object used when committing or rolling back.</param>
  Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
    ' This is the transaction variant of the sorted full read; strOrderBy must again be a complete
    ' ORDER BY list.
    Using objTrace As New TraceObject
      Try
        Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        ' Use base class' connection and transaction
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          ' Allow a 1 minute query.
          scCommand.CommandTimeout = 60
          ' Fill the DataSet
          Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
            sdaSqlDataAdapter.Fill(dsDataSet, "PosMarkdownBarcodes")
          End Using
        End Using
      Catch threadEx As Threading.ThreadAbortException
        objTrace.Exception(threadEx)
        ' Allow this, otherwise some methods get screwed up
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>Fills a DataSet</summary>
  ''' <param name="dsDataSet">DataSet to populate.</param>
  ''' <param name="scConnection">SqlConnection object used to connect to the database.</param>
  ''' <param name="stTransaction">SqlTransaction object used when committing or rolling back.</param>
  ''' <param name="aspParams">Substitution Parameters.</param>
  Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter)
    ' This is the transaction variant of Fill with parameters. The conditions are built the same
    ' way, and having no parameters reads every row.
    Using objTrace As New TraceObject
      Try
        Dim aslConditions As New List(Of String)
        Dim strSQL As String = "SELECT " & _
                               "[ID], [Barcode], [Amount], [Enabled] " & _
                               "FROM [PosMarkdownBarcodes]"
        For Each spParam As SqlClient.SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' "@Enabled" gives "[Enabled] = @Enabled"; the leading "@" is stripped only to form the
          ' column name.
          aslConditions.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
        Next
        If aslConditions.Count > 0 Then
          strSQL &= " WHERE " & Join(aslConditions.ToArray(), " AND ")
        End If
        ' Use base class' connection and transaction
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          ' Allow a 1 minute query.
          scCommand.CommandTimeout = 60
          ' Add the parameters.
          scCommand.Parameters.AddRange(aspParams)
          ' Fill the DataSet
          Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
            sdaSqlDataAdapter.Fill(dsDataSet, "PosMarkdownBarcodes")
          End Using
        End Using
      Catch threadEx As Threading.ThreadAbortException
        objTrace.Exception(threadEx)
        ' Allow this, otherwise some methods get screwed up
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>Fills a DataSet</summary>
  ''' <param name="dsDataSet">DataSet to populate.</param>
  ''' <param name="scConnection">SqlConnection object used to connect to the database.</param>
  ''' <param name="stTransaction">SqlTransaction object used when committing or rolling back.</param>
  ''' <param name="aspParams">Substitution Parameters.</param>
  Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter)
    ' This is the transaction variant of FillSort with parameters. The WHERE clause is built first
    ' and ORDER BY last.
    Using objTrace As New TraceObject
      Try
        Dim aslConditions As New List(Of String)
        Dim strSQL As String = "SELECT " & _
                               "[ID], [Barcode], [Amount], [Enabled] " & _
                               "FROM [PosMarkdownBarcodes]"
        For Each spParam As SqlClient.SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          aslConditions.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
        Next
        If aslConditions.Count > 0 Then
          strSQL &= " WHERE " & Join(aslConditions.ToArray(), " AND ")
        End If
        strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        ' Use base class' connection and transaction
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          ' Allow a 1 minute query.
          scCommand.CommandTimeout = 60
          ' Add the parameters.
          scCommand.Parameters.AddRange(aspParams)
          ' Fill the DataSet
          Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
            sdaSqlDataAdapter.Fill(dsDataSet, "PosMarkdownBarcodes")
          End Using
        End Using
      Catch threadEx As Threading.ThreadAbortException
        objTrace.Exception(threadEx)
        ' Allow this, otherwise some methods get screwed up
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>Fills a DataSet</summary>
  ''' <param name="dsDataSet">DataSet to populate.</param>
  ''' <param name="scConnection">SqlConnection object used to connect to the database.</param>
  ''' <param name="stTransaction">SqlTransaction object used when committing or rolling back.</param>
  ''' <param name="aspParams">Substitution Parameters.</param>
  ''' <remarks>"String" parameters are used in a "LIKE" statement.</remarks>
  Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter)
    ' This is the transaction variant of FillLike. String values use LIKE with caller-supplied
    ' wildcards, and all other values use "=".
    Using objTrace As New TraceObject
      Try
        Dim aslConditions As New List(Of String)
        Dim strSQL As String = "SELECT " & _
                               "[ID], [Barcode], [Amount], [Enabled] " & _
                               "FROM [PosMarkdownBarcodes]"
        For Each spParam As SqlClient.SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' A parameter whose Value is Nothing or DBNull is not a String, so it gets "=".
          If TypeOf spParam.Value Is String Then
            aslConditions.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] LIKE ", spParam.ParameterName))
          Else
            aslConditions.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
          End If
        Next
        If aslConditions.Count > 0 Then
          strSQL &= " WHERE " & Join(aslConditions.ToArray(), " AND ")
        End If
        ' Use base class' connection and transaction
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          ' Allow a 1 minute query.
          scCommand.CommandTimeout = 60
          ' Add the parameters.
          scCommand.Parameters.AddRange(aspParams)
          ' Fill the DataSet
          Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
            sdaSqlDataAdapter.Fill(dsDataSet, "PosMarkdownBarcodes")
          End Using
        End Using
      Catch threadEx As Threading.ThreadAbortException
        objTrace.Exception(threadEx)
        ' Allow this, otherwise some methods get screwed up
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>Fills a DataSet</summary>
  ''' <param name="dsDataSet">DataSet to populate.</param>
  ''' <param name="scConnection">SqlConnection object used to connect to the database.</param>
  ''' <param name="stTransaction">SqlTransaction object used when committing or rolling back.</param>
  ''' <param name="aspParams">Substitution Parameters.</param>
  ''' <remarks>"String" parameters are used in a "LIKE" statement.</remarks>
  Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter)
    ' This is the transaction variant of FillLikeSort. The conditions are built as in FillLike,
    ' then strOrderBy is appended.
    Using objTrace As New TraceObject
      Try
        Dim aslConditions As New List(Of String)
        Dim strSQL As String = "SELECT " & _
                               "[ID], [Barcode], [Amount], [Enabled] " & _
                               "FROM [PosMarkdownBarcodes]"
        For Each spParam As SqlClient.SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          If TypeOf spParam.Value Is String Then
            aslConditions.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] LIKE ", spParam.ParameterName))
          Else
            aslConditions.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
          End If
        Next
        If aslConditions.Count > 0 Then
          strSQL &= " WHERE " & Join(aslConditions.ToArray(), " AND ")
        End If
        strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        ' Use base class' connection and transaction
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          ' Allow a 1 minute query.
          scCommand.CommandTimeout = 60
          ' Add the parameters.
          scCommand.Parameters.AddRange(aspParams)
          ' Fill the DataSet
          Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
            sdaSqlDataAdapter.Fill(dsDataSet, "PosMarkdownBarcodes")
          End Using
        End Using
      Catch threadEx As Threading.ThreadAbortException
        objTrace.Exception(threadEx)
        ' Allow this, otherwise some methods get screwed up
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>Fills a DataSet with PosMarkdownBarcodes rows</summary>
  ''' <param name="dsDataSet">DataSet object to fill with rows</param>
  ''' <param name="scConnection">SqlConnection object used to connect to the database.</param>
  ''' <param name="stTransaction">SqlTransaction object used when committing or rolling back.</param>
  Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, intID As Integer)
    ' This reads one ID inside stTransaction, which must belong to scConnection. A missing ID adds
    ' no rows and is not an error.
    Using objTrace As New TraceObject
      Try
        Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] WHERE " & "[ID] = @ID"
        ' Use base class' connection and transaction
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          ' Allow a 1 minute query.
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddWithValue("@ID", intID)
          ' Fill the DataSet
          Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
            sdaSqlDataAdapter.Fill(dsDataSet, "PosMarkdownBarcodes")
          End Using
        End Using
      Catch threadEx As Threading.ThreadAbortException
        objTrace.Exception(threadEx)
        ' Allow this, otherwise some methods get screwed up
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

#End Region

#End Region

End Class
