' Reads rows of the ProductAdditional table through ADO.NET SqlClient and returns them as a typed
' dataset, a typed data table or a single typed row. Every query selects the same eleven columns.
' The overloads differ in three ways: the first four open their own connection from
' g_strConnectionString while the rest use the caller's; the filter is a Guid key, equality on
' each SqlParameter's name, or LIKE for string values; and some add an ORDER BY that IsSafeOrderBy
' checks first. Each method runs inside a TraceObject and passes any exception to its Exception
' method. Thread aborts are rethrown unchanged, and every other error is wrapped in an
' ApplicationException naming the table.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductAdditional

#Region "Get Data"

   ''' <summary>
   ''' Accepts only a comma-separated list of column names, each optionally dotted or bracketed and
   ''' followed by ASC or DESC. "[ProductCode] DESC, FreightCost" passes, while anything with a quote,
   ''' semicolon, parenthesis, hyphen, operator or other extra word fails. The result is pasted
   ''' straight into the SQL text, so widening this pattern
   ''' widens what a caller can put into the statement. In .NET, \w also matches Unicode letters,
   ''' digits and underscore. Nothing returns True.
   ''' </summary>
   Private Shared Function IsSafeOrderBy(ByVal strOrderBy As String) As Boolean
      ' The whole list is optional in the pattern, so an empty string also matches, and callers
      ' turn both Nothing and an empty string into ORDER BY (SELECT NULL). Each item may have
      ' several dotted parts, so "p.[FreightCost] asc" passes under IgnoreCase. A bracketed part
      ' may hold spaces but no closing bracket.
      Return strOrderBy Is Nothing OrElse System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, _
         "^\s*((\[[\w\s]+\]|\w+)(\.(\[[\w\s]+\]|\w+))*(\s+(ASC|DESC))?(\s*,\s*(\[[\w\s]+\]|\w+)(\.(\[[\w\s]+\]|\w+))*(\s+(ASC|DESC))?)*)?\s*$", _
         System.Text.RegularExpressions.RegexOptions.IgnoreCase)
   End Function

   ''' <summary>
   ''' Returns a new typed dataset holding the rows whose ProductAdditionalID equals the given Guid,
   ''' sorted by the caller's ORDER BY text. It opens and disposes its own connection, so the caller
   ''' supplies none. An unknown Guid still returns a dataset, just without rows.
   ''' </summary>
   Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidProductAdditionalID As Guid) As clsDsProductAdditional
      ' The TraceObject spans the whole call, including the Return, and each Catch below hands the
      ' exception to its Exception method before rethrowing.
      Using top As New TraceObject()
         ' Left unassigned here. The Return is reached only when the Try completes, because both
         ' Catch blocks rethrow, so a caller never receives an unfilled value.
         Dim dsDataSet As clsDsProductAdditional
         Try
            ' Checked before any SQL is built or any connection opened, so rejected sort text
            ' costs no round trip. The ApplicationException thrown here is caught by the generic
            ' Catch below and wrapped a second time with the table name.
            If Not IsSafeOrderBy(strOrderBy) Then
               Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
            ' ORDER BY needs an expression and SQL Server rejects a bare constant there, so
            ' (SELECT NULL) fills the clause when no sort is given and leaves row order
            ' unspecified. Example: strOrderBy "ProductCode DESC" ends the statement with "ORDER
            ' BY ProductCode DESC".
            Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], " & _
                                          "[FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], " & _
                                          "[ProductCoOLLogo], [ProductAdditionalLabelName1], " & _
                                          "[ProductAdditionalLabelName2], " & _
                                          "[ProductCreated], [VehicleID] " & _
                                          "FROM [ProductAdditional] " & _
                                          "WHERE [ProductAdditionalID] = @ProductAdditionalID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
            ' The Using disposes the connection even when Fill throws; the explicit Close below
            ' runs only on success.
            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
               scConnection.Open()
               Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                  ' Sixty seconds, double the ADO.NET default of thirty; every method in this
                  ' class uses the same value.
                  scCommand.CommandTimeout = 60
                  ' AddWithValue infers the SQL type from the Guid, giving a uniqueidentifier
                  ' parameter.
                  scCommand.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)
                  Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                     dsDataSet = New clsDsProductAdditional
                     ' Rows go into the dataset table named ProductAdditional; Fill creates a
                     ' table of that name if the dataset lacks one.
                     sdAdapter.Fill(dsDataSet, "ProductAdditional")
                  End Using
               End Using
               scConnection.Close()
            End Using
         Catch xThreadAbort As System.Threading.ThreadAbortException
            ' Kept apart from the generic Catch so an aborting thread sees its own
            ' ThreadAbortException, rethrown with its stack intact, rather than an
            ' ApplicationException.
            top.Exception(xThreadAbort)
            Throw
         Catch ex As Exception
            top.Exception(ex)
            ' The original exception stays as InnerException and its message is appended. Callers
            ' therefore see one ApplicationException type for every failure, including the sort
            ' and parameter-name checks thrown inside the Try.
            Throw New System.ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
         End Try
         Return dsDataSet
      End Using
   End Function

   ''' <summary>
   ''' Same key filter and columns as GetDataSetSort but with no ORDER BY, so row order is up to the
   ''' server. It likewise opens its own connection and returns a new dataset.
   ''' </summary>
   Friend Shared Function GetRecord(ByVal guidProductAdditionalID As Guid) As clsDsProductAdditional
      Using top As New TraceObject()
         Dim dsDataSet As clsDsProductAdditional
         Try
            Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], " & _
                                          "[FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], " & _
                                          "[ProductCoOLLogo], [ProductAdditionalLabelName1], " & _
                                          "[ProductAdditionalLabelName2], " & _
                                          "[ProductCreated], [VehicleID] " & _
                                          "FROM [ProductAdditional] " & _
                                          "WHERE [ProductAdditionalID] = @ProductAdditionalID"
            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
               scConnection.Open()
               Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                  scCommand.CommandTimeout = 60
                  scCommand.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)
                  Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                     dsDataSet = New clsDsProductAdditional
                     sdAdapter.Fill(dsDataSet, "ProductAdditional")
                  End Using
               End Using
               scConnection.Close()
            End Using
         Catch xThreadAbort As System.Threading.ThreadAbortException
            top.Exception(xThreadAbort)
            Throw
         Catch ex As Exception
            top.Exception(ex)
            Throw New System.ApplicationException("clsDbProductAdditional.GetRecord: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
         End Try
         Return dsDataSet
      End Using
   End Function

   ''' <summary>
   ''' Filters by equality on every supplied parameter, taking each column name from the parameter
   ''' name, and opens its own connection. With no parameters the statement has no WHERE, and the
   ''' dataset receives every row of the table.
   ''' </summary>
   Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductAdditional
      Using top As New TraceObject()
         Dim dsDataSet As clsDsProductAdditional
         Try
            Dim strSQL As String
            Dim spParameter As SqlClient.SqlParameter
            Dim lstParts As New List(Of String)
            strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], " & _
                           "[FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], " & _
                           "[ProductCoOLLogo], [ProductAdditionalLabelName1], " & _
                           "[ProductAdditionalLabelName2], " & _
                           "[ProductCreated], [VehicleID] " & _
                           "FROM [ProductAdditional]"
            For Each spParameter In aspParams
               ' The name is the only link between a parameter and its column, so a missing @ is
               ' rejected before the connection opens. A name that is not a column of
               ' ProductAdditional fails at the server with an invalid column error, which is
               ' wrapped below.
               If Not spParameter.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                        "Parameter: " & spParameter.ParameterName)
               End If
               ' Trim strips @ from both ends of the name. Example: @ProductCode yields
               ' "[ProductCode] = @ProductCode".
               lstParts.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next
            If lstParts.Count > 0 Then
               ' Conditions are joined with AND, so a row must satisfy all of them. Example:
               ' @ProductCode and @VehicleID give "WHERE [ProductCode] = @ProductCode AND
               ' [VehicleID] = @VehicleID".
               strSQL = strSQL & " WHERE " & Join(lstParts.ToArray, " AND ")
            End If
            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
               scConnection.Open()
               Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                  scCommand.CommandTimeout = 60
                  ' The caller's own SqlParameter instances join this command's collection.
                  ' ADO.NET lets a SqlParameter belong to only one collection at a time, so
                  ' callers should build fresh parameters for each call.
                  scCommand.Parameters.AddRange(aspParams)
                  Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                     dsDataSet = New clsDsProductAdditional
                     sdAdapter.Fill(dsDataSet, "ProductAdditional")
                  End Using
               End Using
               scConnection.Close()
            End Using
         Catch xThreadAbort As System.Threading.ThreadAbortException
            top.Exception(xThreadAbort)
            Throw
         Catch ex As Exception
            top.Exception(ex)
            Throw New System.ApplicationException("clsDbProductAdditional.GetRecord: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
         End Try
         Return dsDataSet
      End Using
   End Function

   Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductAdditional
      Using top As New TraceObject()
         Dim dsDataSet As clsDsProductAdditional
         Try
            Dim strSQL As String
            Dim spParameter As SqlClient.SqlParameter
            Dim lstParts As New List(Of String)
            strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], " & _
                           "[FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], " & _
                           "[ProductCoOLLogo], [ProductAdditionalLabelName1], " & _
                           "[ProductAdditionalLabelName2], " & _
                           "[ProductCreated], [VehicleID] " & _
                           "FROM [ProductAdditional]"
            For Each spParameter In aspParams
               If Not spParameter.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                        "Parameter: " & spParameter.ParameterName)
               End If
               ' The test uses the run-time type of Value, so a Guid, Decimal, DateTime or
               ' DBNull.Value takes the equality branch. A DBNull value produces "= @Name", which
               ' matches no row under ANSI null comparison.
               If TypeOf spParameter.Value Is String Then
                  lstParts.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
               Else
                  lstParts.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
               End If
            Next
            If lstParts.Count > 0 Then
               strSQL = strSQL & " WHERE " & Join(lstParts.ToArray, " AND ")
            End If
            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
               scConnection.Open()
               Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                  scCommand.CommandTimeout = 60
                  scCommand.Parameters.AddRange(aspParams)
                  Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                     dsDataSet = New clsDsProductAdditional
                     sdAdapter.Fill(dsDataSet, "ProductAdditional")
                  End Using
               End Using
               scConnection.Close()
            End Using
         Catch xThreadAbort As System.Threading.ThreadAbortException
            top.Exception(xThreadAbort)
            Throw
         Catch ex As Exception
            top.Exception(ex)
            Throw New System.ApplicationException("clsDbProductAdditional.GetRecord: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
         End Try
         Return dsDataSet
      End Using
   End Function

   ''' <summary>
   ''' Reads the whole table over the caller's connection and returns its first row, or Nothing when
   ''' the table is empty. With no ORDER BY the server decides which row comes first, so this suits
   ''' callers that expect at most one row or accept any of them.
   ''' </summary>
   Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection) As clsDrProductAdditional
      Using top As New TraceObject()
         Dim drDataRow As clsDrProductAdditional = Nothing
         Try
            Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], " & _
                                          "[ProductCode], [FreightCost], [ProductCoOLPercentage], " & _
                                          "[ProductCoOLDescription], [ProductCoOLLogo], " & _
                                          "[ProductAdditionalLabelName1], [ProductAdditionalLabelName2], " & _
                                          "[ProductCreated], [VehicleID] " & _
                                          "FROM [ProductAdditional]"
            ' The connection is neither opened nor closed here. SqlDataAdapter.Fill opens a closed
            ' connection and closes it again afterwards, and leaves an already open one open, so
            ' callers may pass either.
            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  ' The table is created per call and disposed at the end of this Using. The
                  ' returned row still refers to it through its Table property.
                  Using dtDataTable As New clsDtProductAdditional
                     sdAdapter.Fill(dtDataTable)
                     If dtDataTable.Rows.Count > 0 Then
                        ' Rows(0) is typed as DataRow, so this is a narrowing conversion checked
                        ' at run time. It throws InvalidCastException, wrapped below, if the
                        ' table's rows are not clsDrProductAdditional instances.
                        drDataRow = dtDataTable.Rows(0)
                     End If
                  End Using
               End Using
            End Using
         Catch xThreadAbort As System.Threading.ThreadAbortException
            top.Exception(xThreadAbort)
            Throw
         Catch ex As Exception
            top.Exception(ex)
            Throw New System.ApplicationException("clsDbProductAdditional.GetDataRow: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
         End Try
         Return drDataRow
      End Using
   End Function

   Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrProductAdditional
      Using top As New TraceObject()
         Dim drDataRow As clsDrProductAdditional = Nothing
         Try
            Dim strSQL As String
            Dim spParameter As SqlClient.SqlParameter
            Dim lstParts As New List(Of String)
            strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], " & _
                           "[ProductCode], [FreightCost], [ProductCoOLPercentage], " & _
                           "[ProductCoOLDescription], [ProductCoOLLogo], " & _
                           "[ProductAdditionalLabelName1], [ProductAdditionalLabelName2], " & _
                           "[ProductCreated], [VehicleID] " & _
                           "FROM [ProductAdditional]"
            For Each spParameter In aspParams
               If Not spParameter.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                        "Parameter: " & spParameter.ParameterName)
               End If
               lstParts.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next
            If lstParts.Count > 0 Then
               strSQL = strSQL & " WHERE " & Join(lstParts.ToArray, " AND ")
            End If
            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddRange(aspParams)
               Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  Using dtDataTable As New clsDtProductAdditional
                     ' When several rows match, Fill loads all of them, but only Rows(0) is
                     ' returned.
                     sdAdapter.Fill(dtDataTable)
                     If dtDataTable.Rows.Count > 0 Then
                        drDataRow = dtDataTable.Rows(0)
                     End If
                  End Using
               End Using
            End Using
         Catch xThreadAbort As System.Threading.ThreadAbortException
            top.Exception(xThreadAbort)
            Throw
         Catch ex As Exception
            top.Exception(ex)
            Throw New System.ApplicationException("clsDbProductAdditional.GetDataRow: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
         End Try
         Return drDataRow
      End Using
   End Function

   ''' <summary>
   ''' Combines the LIKE-for-strings filter of GetRecordLike with the first-row result of
   ''' GetDataRow. When a wildcard pattern matches several rows, only the first one the server
   ''' returns is kept.
   ''' </summary>
   Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrProductAdditional
      Using top As New TraceObject()
         Dim drDataRow As clsDrProductAdditional = Nothing
         Try
            Dim strSQL As String
            Dim spParameter As SqlClient.SqlParameter
            Dim lstParts As New List(Of String)
            strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], " & _
                           "[ProductCode], [FreightCost], [ProductCoOLPercentage], " & _
                           "[ProductCoOLDescription], [ProductCoOLLogo], " & _
                           "[ProductAdditionalLabelName1], [ProductAdditionalLabelName2], " & _
                           "[ProductCreated], [VehicleID] " & _
                           "FROM [ProductAdditional]"
            For Each spParameter In aspParams
               If Not spParameter.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                        "Parameter: " & spParameter.ParameterName)
               End If
               ' String values go through LIKE even without % or _, so an underscore inside a
               ' plain code acts as a single-character wildcard.
               If TypeOf spParameter.Value Is String Then
                  lstParts.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
               Else
                  lstParts.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
               End If
            Next
            If lstParts.Count > 0 Then
               strSQL = strSQL & " WHERE " & Join(lstParts.ToArray, " AND ")
            End If
            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddRange(aspParams)
               Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  Using dtDataTable As New clsDtProductAdditional
                     sdAdapter.Fill(dtDataTable)
                     If dtDataTable.Rows.Count > 0 Then
                        drDataRow = dtDataTable.Rows(0)
                     End If
                  End Using
               End Using
            End Using
         Catch xThreadAbort As System.Threading.ThreadAbortException
            top.Exception(xThreadAbort)
            Throw
         Catch ex As Exception
            top.Exception(ex)
            Throw New System.ApplicationException("clsDbProductAdditional.GetDataRow: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
         End Try
         Return drDataRow
      End Using
   End Function

   ''' <summary>
   ''' Looks up a row by its ProductAdditionalID on the caller's connection; Nothing means no row
   ''' has that Guid.
   ''' </summary>
   Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal guidProductAdditionalID As Guid) As clsDrProductAdditional
      Using top As New TraceObject()
         Dim drDataRow As clsDrProductAdditional = Nothing
         Try
            Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], " & _
                                          "[ProductCode], [FreightCost], [ProductCoOLPercentage], " & _
                                          "[ProductCoOLDescription], [ProductCoOLLogo], " & _
                                          "[ProductAdditionalLabelName1], [ProductAdditionalLabelName2], " & _
                                          "[ProductCreated], [VehicleID] " & _
                                          "FROM [ProductAdditional] " & _
                                          "WHERE [ProductAdditionalID] = @ProductAdditionalID"
            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)
               Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  Using dtDataTable As New clsDtProductAdditional
                     ' If more than one row carried the Guid, all would be loaded and only the
                     ' first returned.
                     sdAdapter.Fill(dtDataTable)
                     If dtDataTable.Rows.Count > 0 Then
                        drDataRow = dtDataTable.Rows(0)
                     End If
                  End Using
               End Using
            End Using
         Catch xThreadAbort As System.Threading.ThreadAbortException
            top.Exception(xThreadAbort)
            Throw
         Catch ex As Exception
            top.Exception(ex)
            Throw New System.ApplicationException("clsDbProductAdditional.GetDataRow: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
         End Try
         Return drDataRow
      End Using
   End Function

   ''' <summary>
   ''' Returns every row of the table in a new typed table, in whatever order the server produces.
   ''' An empty table yields a table with no rows rather than Nothing.
   ''' </summary>
   Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As clsDtProductAdditional
      Using top As New TraceObject()
         Dim dtDataTable As clsDtProductAdditional
         Try
            Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], " & _
                                   "[ProductCode], [FreightCost], [ProductCoOLPercentage], " & _
                                          "[ProductCoOLDescription], [ProductCoOLLogo], " & _
                                          "[ProductAdditionalLabelName1], [ProductAdditionalLabelName2], " & _
                                   "[ProductCreated], [VehicleID] " & _
                                   "FROM [ProductAdditional]"
            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  ' Unlike in the GetDataRow overloads, this table is not in a Using because it is
                  ' handed to the caller, who then owns it.
                  dtDataTable = New clsDtProductAdditional
                  sdAdapter.Fill(dtDataTable)
               End Using
            End Using
         Catch xThreadAbort As System.Threading.ThreadAbortException
            top.Exception(xThreadAbort)
            Throw
         Catch ex As Exception
            top.Exception(ex)
            Throw New System.ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
         End Try
         Return dtDataTable
      End Using
   End Function

   ''' <summary>
   ''' Returns the whole table under the caller's ORDER BY, which is validated before the statement
   ''' is built. Example: "[ProductCreated] DESC" puts the largest ProductCreated value first.
   ''' </summary>
   Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDtProductAdditional
      Using top As New TraceObject()
         Dim dtDataTable As clsDtProductAdditional
         Try
            If Not IsSafeOrderBy(strOrderBy) Then
               Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
            Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], " & _
                                   "[ProductCode], [FreightCost], [ProductCoOLPercentage], " & _
                                          "[ProductCoOLDescription], [ProductCoOLLogo], " & _
                                          "[ProductAdditionalLabelName1], [ProductAdditionalLabelName2], " & _
                                   "[ProductCreated], [VehicleID] " & _
                                   "FROM [ProductAdditional] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  dtDataTable = New clsDtProductAdditional
                  sdAdapter.Fill(dtDataTable)
               End Using
            End Using
         Catch xThreadAbort As System.Threading.ThreadAbortException
            top.Exception(xThreadAbort)
            Throw
         Catch ex As Exception
            top.Exception(ex)
            Throw New System.ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
         End Try
         Return dtDataTable
      End Using
   End Function

   ''' <summary>
   ''' Returns all rows matching the equality filter, built as in GetRecord, over the caller's
   ''' connection; no parameters means the whole table.
   ''' </summary>
   Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductAdditional
      Using top As New TraceObject()
         Dim dtDataTable As clsDtProductAdditional
         Try
            Dim strSQL As String
            Dim spParameter As SqlClient.SqlParameter
            Dim lstParts As New List(Of String)
            strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], " & _
                                   "[ProductCode], [FreightCost], [ProductCoOLPercentage], " & _
                                          "[ProductCoOLDescription], [ProductCoOLLogo], " & _
                                          "[ProductAdditionalLabelName1], [ProductAdditionalLabelName2], " & _
                                   "[ProductCreated], [VehicleID] " & _
                                   "FROM [ProductAdditional]"
            For Each spParameter In aspParams
               If Not spParameter.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                        "Parameter: " & spParameter.ParameterName)
               End If
               lstParts.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next
            If lstParts.Count > 0 Then
               strSQL = strSQL & " WHERE " & Join(lstParts.ToArray, " AND ")
            End If
            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               ' Parameters are attached only after the WHERE text is final, and SQL Server binds
               ' each one to the placeholder with the same name in that text.
               scCommand.Parameters.AddRange(aspParams)
               Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  dtDataTable = New clsDtProductAdditional
                  sdAdapter.Fill(dtDataTable)
               End Using
            End Using
         Catch xThreadAbort As System.Threading.ThreadAbortException
            top.Exception(xThreadAbort)
            Throw
         Catch ex As Exception
            top.Exception(ex)
            Throw New System.ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
         End Try
         Return dtDataTable
      End Using
   End Function

   Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductAdditional
      Using top As New TraceObject()
         Dim dtDataTable As clsDtProductAdditional
         Try
            Dim strSQL As String
            Dim spParameter As SqlClient.SqlParameter
            Dim lstParts As New List(Of String)
            strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], " & _
                                   "[ProductCode], [FreightCost], [ProductCoOLPercentage], " & _
                                          "[ProductCoOLDescription], [ProductCoOLLogo], " & _
                                          "[ProductAdditionalLabelName1], [ProductAdditionalLabelName2], " & _
                                   "[ProductCreated], [VehicleID] " & _
                                   "FROM [ProductAdditional]"
            For Each spParameter In aspParams
               If Not spParameter.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                        "Parameter: " & spParameter.ParameterName)
               End If
               lstParts.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next
            If lstParts.Count > 0 Then
               strSQL = strSQL & " WHERE " & Join(lstParts.ToArray, " AND ")
            End If
            If Not IsSafeOrderBy(strOrderBy) Then
               Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
            ' With no sort text the clause becomes ORDER BY (SELECT NULL), which keeps the
            ' statement valid while defining no order.
            strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddRange(aspParams)
               Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  dtDataTable = New clsDtProductAdditional
                  sdAdapter.Fill(dtDataTable)
               End Using
            End Using
         Catch xThreadAbort As System.Threading.ThreadAbortException
            top.Exception(xThreadAbort)
            Throw
         Catch ex As Exception
            top.Exception(ex)
            Throw New System.ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
         End Try
         Return dtDataTable
      End Using
   End Function

   Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductAdditional
      Using top As New TraceObject()
         Dim dtDataTable As clsDtProductAdditional
         Try
            Dim strSQL As String
            Dim spParameter As SqlClient.SqlParameter
            Dim lstParts As New List(Of String)
            strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], " & _
                                   "[ProductCode], [FreightCost], [ProductCoOLPercentage], " & _
                                          "[ProductCoOLDescription], [ProductCoOLLogo], " & _
                                          "[ProductAdditionalLabelName1], [ProductAdditionalLabelName2], " & _
                                   "[ProductCreated], [VehicleID] " & _
                                   "FROM [ProductAdditional]"
            For Each spParameter In aspParams
               If Not spParameter.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                        "Parameter: " & spParameter.ParameterName)
               End If
               ' Because the branch depends on the value's type, a code passed as a String uses
               ' LIKE while the same field passed as any other type uses equality.
               If TypeOf spParameter.Value Is String Then
                  lstParts.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
               Else
                  lstParts.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
               End If
            Next
            If lstParts.Count > 0 Then
               strSQL = strSQL & " WHERE " & Join(lstParts.ToArray, " AND ")
            End If
            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddRange(aspParams)
               Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  dtDataTable = New clsDtProductAdditional
                  sdAdapter.Fill(dtDataTable)
               End Using
            End Using
         Catch xThreadAbort As System.Threading.ThreadAbortException
            top.Exception(xThreadAbort)
            Throw
         Catch ex As Exception
            top.Exception(ex)
            Throw New System.ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
         End Try
         Return dtDataTable
      End Using
   End Function


#End Region

End Class
