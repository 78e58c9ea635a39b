' Reads rows of the OperatorAccess table (columns fldOperatorCode, fldAccessID and
' fldOperatorAccessGranted) and returns them as a typed dataset, a typed table or a single typed
' row. The overloads differ in how rows are filtered. Some take the two key values directly.
' Others build the filter from caller-supplied SqlParameters whose names become column names,
' matching exactly or with LIKE for string values. Some also append a caller-supplied ORDER BY.
' Overloads taking a SqlTransaction bind their command to it so they read inside that transaction;
' the rest use the connection alone. Every method runs inside a TraceObject scope, reports
' failures to it and rethrows them.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOperatorAccess

#Region "Methods"

#Region "Data access"

   ''' <summary>
   ''' Returns a typed dataset whose OperatorAccess table holds the rows matching every supplied
   ''' parameter, sorted by strOrderBy. Each parameter names the filter column and also carries the
   ''' bound value, so the caller picks columns by naming parameters after them. With no parameters
   ''' the whole table is read.
   ''' </summary>
   Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsOperatorAccess

      ' The TraceObject is created before the Try so the Using disposes it on every exit,
      ' including the rethrow paths, and the Catch blocks can still report to it.
      Using tmMe As New modPerformance.TraceObject()
         Try
            Dim alWhereParameters As New List(Of String)

            Dim stnSqlText As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
            ' Each parameter name, minus its '@', becomes a bracketed column name, so names must
            ' match columns of OperatorAccess exactly; for example '@fldAccessID' yields
            ' '[fldAccessID] ...'. Only the name enters the SQL text; the value stays a bound
            ' parameter.
            For Each spParam As SqlParameter In aspParams
               ' This throw happens inside the Try, so the generic Catch below logs it and wraps
               ' it again; callers see an ApplicationException whose InnerException carries this
               ' message.
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Only values of type String get LIKE, so callers can pass wildcard patterns; every
               ' other type, DBNull.Value included, gets '='. Example: @fldOperatorCode =
               ' CShort(7) and @fldAccessID = "12%" produce '[fldOperatorCode] = @fldOperatorCode
               ' AND [fldAccessID] LIKE @fldAccessID'.
               If TypeOf spParam.Value Is String Then
                  alWhereParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  alWhereParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next spParam
            ' With no parameters the list stays empty and no WHERE clause is added, so every row
            ' is selected; otherwise the conditions are joined with AND, so a row must satisfy all
            ' of them.
            If alWhereParameters.Count > 0 Then
               stnSqlText &= " WHERE " & Join(alWhereParameters.ToArray, " AND ")
            End If
            ' strOrderBy is appended exactly as written, so it must already be a valid ORDER BY
            ' list such as "[fldAccessID] DESC".
            stnSqlText &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
            ' CommandTimeout is in seconds; 60 doubles the SqlCommand default of 30 for this
            ' query.
            Using scmCommand As New SqlCommand(stnSqlText, scConnection)
               scmCommand.CommandTimeout = 60
               ' The parameter objects themselves are attached, so each placeholder written into
               ' the WHERE text above gets its value bound by name.
               scmCommand.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  ' Assigning to the function name sets the value returned at End Function; if
                  ' Fill throws, control leaves through the Catch and this half-filled dataset is
                  ' never returned.
                  GetDataSetLikeSort = New clsDsOperatorAccess()
                  ' Fill loads the rows into the dataset's table named OperatorAccess; if the
                  ' connection is closed, the adapter opens it for the call and closes it
                  ' afterwards, while an open connection is left open.
                  sdaAdapter.Fill(GetDataSetLikeSort, "OperatorAccess")
               End Using
            End Using
         Catch exError As Threading.ThreadAbortException
            ' ThreadAbortException has its own Catch so it is logged and rethrown unchanged by the
            ' bare Throw instead of being wrapped as an ApplicationException below.
            tmMe.Exception(exError)
            Throw
         Catch exError As Exception
            tmMe.Exception(exError)
            ' Any other failure, including the missing-'@' check above, is logged and rethrown as
            ' an ApplicationException whose message prefixes the original text and whose
            ' InnerException keeps the original error.
            Throw New ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Returns a typed dataset holding the OperatorAccess rows whose fldOperatorCode and fldAccessID
   ''' both equal the given values, in no specified order; when nothing matches, the table is empty
   ''' rather than Nothing.
   ''' </summary>
   Friend Shared Function GetDataSet(scConnection As SqlConnection, shtfldOperatorCode As Short, lngfldAccessID As Long) As GalneVan.clsDsOperatorAccess

      Using tmMe As New modPerformance.TraceObject()
         Try
            Dim stnSqlText As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"
            Using scmCommand As New SqlCommand(stnSqlText, scConnection)
               scmCommand.CommandTimeout = 60
               ' AddWithValue infers the SQL type from the .NET value, so the Short is sent as
               ' smallint and the Long as bigint; changing these argument types changes what the
               ' server receives.
               scmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
               scmCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  GetDataSet = New clsDsOperatorAccess()
                  sdaAdapter.Fill(GetDataSet, "OperatorAccess")
               End Using
            End Using
         Catch exError As Threading.ThreadAbortException
            tmMe.Exception(exError)
            Throw
         Catch exError As Exception
            tmMe.Exception(exError)
            Throw New ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Applies the same two-key filter as GetDataSet, with strOrderBy appended verbatim as the ORDER
   ''' BY list.
   ''' </summary>
   Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, shtfldOperatorCode As Short, lngfldAccessID As Long) As GalneVan.clsDsOperatorAccess

      Using tmMe As New modPerformance.TraceObject()
         Try
            ' When strOrderBy is Nothing or empty, '(SELECT NULL)' fills the ORDER BY so the
            ' statement stays valid; the server accepts that constant subquery and applies no
            ' particular order.
            Dim stnSqlText As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
            Using scmCommand As New SqlCommand(stnSqlText, scConnection)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
               scmCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  GetDataSetSort = New clsDsOperatorAccess()
                  sdaAdapter.Fill(GetDataSetSort, "OperatorAccess")
               End Using
            End Using
         Catch exError As Threading.ThreadAbortException
            tmMe.Exception(exError)
            Throw
         Catch exError As Exception
            tmMe.Exception(exError)
            Throw New ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Runs the same two-key query as GetDataSet and also returns a dataset, so callers still read
   ''' the row from its OperatorAccess table; only the error message prefix differs.
   ''' </summary>
   Friend Shared Function GetRecord(scConnection As SqlConnection, shtfldOperatorCode As Short, lngfldAccessID As Long) As GalneVan.clsDsOperatorAccess

      Using tmMe As New modPerformance.TraceObject()
         Try
            Dim stnSqlText As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"
            Using scmCommand As New SqlCommand(stnSqlText, scConnection)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
               scmCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  GetRecord = New clsDsOperatorAccess()
                  sdaAdapter.Fill(GetRecord, "OperatorAccess")
               End Using
            End Using
         Catch exError As Threading.ThreadAbortException
            tmMe.Exception(exError)
            Throw
         Catch exError As Exception
            tmMe.Exception(exError)
            Throw New ApplicationException("clsDbOperatorAccess.GetRecord: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Parameter-driven lookup in which every parameter becomes an '=' condition whatever its
   ''' value's type, so a String such as "A%" is matched literally, unlike in GetRecordLike. No
   ''' parameters means the whole table.
   ''' </summary>
   Friend Shared Function GetRecord(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As GalneVan.clsDsOperatorAccess

      Using tmMe As New modPerformance.TraceObject()
         Try
            Dim alWhereParameters As New List(Of String)

            Dim stnSqlText As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               alWhereParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            If alWhereParameters.Count > 0 Then
               stnSqlText &= " WHERE " & Join(alWhereParameters.ToArray, " AND ")
            End If
            Using scmCommand As New SqlCommand(stnSqlText, scConnection)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  GetRecord = New clsDsOperatorAccess()
                  sdaAdapter.Fill(GetRecord, "OperatorAccess")
               End Using
            End Using
         Catch exError As Threading.ThreadAbortException
            tmMe.Exception(exError)
            Throw
         Catch exError As Exception
            tmMe.Exception(exError)
            Throw New ApplicationException("clsDbOperatorAccess.GetRecord: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Same as the parameter overload of GetRecord, except that String values are compared with
   ''' LIKE, so '%' and '_' inside them act as wildcards; other values still use '='.
   ''' </summary>
   Friend Shared Function GetRecordLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As GalneVan.clsDsOperatorAccess

      Using tmMe As New modPerformance.TraceObject()
         Try
            Dim alWhereParameters As New List(Of String)

            Dim stnSqlText As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' DBNull.Value is not a String and so produces '= @name'; under SQL Server's
               ' default ANSI_NULLS behaviour such a comparison is never true, so that condition
               ' excludes every row.
               If TypeOf spParam.Value Is String Then
                  alWhereParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  alWhereParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next spParam
            If alWhereParameters.Count > 0 Then
               stnSqlText &= " WHERE " & Join(alWhereParameters.ToArray, " AND ")
            End If
            Using scmCommand As New SqlCommand(stnSqlText, scConnection)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  GetRecordLike = New clsDsOperatorAccess()
                  sdaAdapter.Fill(GetRecordLike, "OperatorAccess")
               End Using
            End Using
         Catch exError As Threading.ThreadAbortException
            tmMe.Exception(exError)
            Throw
         Catch exError As Exception
            tmMe.Exception(exError)
            Throw New ApplicationException("clsDbOperatorAccess.GetRecord: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Returns the first row of the unfiltered, unordered OperatorAccess table, read inside the
   ''' given transaction, or Nothing when the table is empty. All rows are fetched before the first
   ''' is taken, and which row comes first is up to the server.
   ''' </summary>
   Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction) As GalneVan.clsDbOperatorAccess.clsDrOperatorAccess

      Using tmMe As New modPerformance.TraceObject()
         ' Declared outside the Try so the Return after End Try can see it; it stays Nothing
         ' unless the fill produced at least one row.
         Dim drResultRow As clsDbOperatorAccess.clsDrOperatorAccess = Nothing
         Try
            Dim stnSqlText As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
            ' Passing the transaction enlists the command in it; SqlClient refuses to run a
            ' command that lacks the transaction on a connection with a pending local transaction,
            ' so callers inside one need these overloads.
            Using scmCommand As New SqlCommand(stnSqlText, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  ' The rows are filled into a short-lived typed table that the Using disposes
                  ' once the first row has been picked out.
                  Using dtTable As New clsDtOperatorAccess
                     sdaAdapter.Fill(dtTable)
                     ' The CType relies on rows filled into clsDtOperatorAccess being
                     ' clsDrOperatorAccess instances; any other row type would raise
                     ' InvalidCastException here, which the Catch wraps.
                     If dtTable.Rows.Count > 0 Then drResultRow = CType(dtTable.Rows(0), clsDbOperatorAccess.clsDrOperatorAccess)
                  End Using
               End Using
            End Using
         Catch exError As Threading.ThreadAbortException
            tmMe.Exception(exError)
            Throw
         Catch exError As Exception
            tmMe.Exception(exError)
            Throw New ApplicationException("clsDbOperatorAccess.GetDataRow: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
         End Try
         ' Reached only when nothing was thrown, so Nothing here always means no row was found
         ' rather than an error.
         Return drResultRow
      End Using
   End Function

   ''' <summary>
   ''' Returns the first row matching every parameter with '=' inside the given transaction, or
   ''' Nothing. Parameter names serve as column names, as in the other parameter overloads, and no
   ''' parameters selects from the whole table.
   ''' </summary>
   Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As GalneVan.clsDbOperatorAccess.clsDrOperatorAccess

      Using tmMe As New modPerformance.TraceObject()
         Dim drResultRow As clsDbOperatorAccess.clsDrOperatorAccess = Nothing
         Try
            Dim alWhereParameters As New List(Of String)

            Dim stnSqlText As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               alWhereParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            If alWhereParameters.Count > 0 Then
               stnSqlText &= " WHERE " & Join(alWhereParameters.ToArray, " AND ")
            End If
            Using scmCommand As New SqlCommand(stnSqlText, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  Using dtTable As New clsDtOperatorAccess
                     sdaAdapter.Fill(dtTable)
                     If dtTable.Rows.Count > 0 Then drResultRow = CType(dtTable.Rows(0), clsDbOperatorAccess.clsDrOperatorAccess)
                  End Using
               End Using
            End Using
         Catch exError As Threading.ThreadAbortException
            tmMe.Exception(exError)
            Throw
         Catch exError As Exception
            tmMe.Exception(exError)
            Throw New ApplicationException("clsDbOperatorAccess.GetDataRow: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
         End Try
         Return drResultRow
      End Using
   End Function

   ''' <summary>
   ''' Transaction-bound variant of GetDataRow that compares String values with LIKE and other
   ''' values with '='. When several rows match, the first one the server returns wins, since there
   ''' is no ORDER BY.
   ''' </summary>
   Friend Shared Function GetDataRowLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As GalneVan.clsDbOperatorAccess.clsDrOperatorAccess

      Using tmMe As New modPerformance.TraceObject()
         Dim drResultRow As clsDbOperatorAccess.clsDrOperatorAccess = Nothing
         Try
            Dim alWhereParameters As New List(Of String)

            Dim stnSqlText As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               If TypeOf spParam.Value Is String Then
                  alWhereParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  alWhereParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next spParam
            If alWhereParameters.Count > 0 Then
               stnSqlText &= " WHERE " & Join(alWhereParameters.ToArray, " AND ")
            End If
            Using scmCommand As New SqlCommand(stnSqlText, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  Using dtTable As New clsDtOperatorAccess
                     sdaAdapter.Fill(dtTable)
                     If dtTable.Rows.Count > 0 Then drResultRow = CType(dtTable.Rows(0), clsDbOperatorAccess.clsDrOperatorAccess)
                  End Using
               End Using
            End Using
         Catch exError As Threading.ThreadAbortException
            tmMe.Exception(exError)
            Throw
         Catch exError As Exception
            tmMe.Exception(exError)
            Throw New ApplicationException("clsDbOperatorAccess.GetDataRow: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
         End Try
         Return drResultRow
      End Using
   End Function

   ''' <summary>
   ''' Looks up the row with the given fldOperatorCode and fldAccessID inside the transaction and
   ''' returns it, or Nothing when no row has that pair.
   ''' </summary>
   Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction, shtfldOperatorCode As Short, lngfldAccessID As Long) As GalneVan.clsDbOperatorAccess.clsDrOperatorAccess

      Using tmMe As New modPerformance.TraceObject()
         Dim drResultRow As clsDbOperatorAccess.clsDrOperatorAccess = Nothing
         Try
            Dim stnSqlText As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"
            Using scmCommand As New SqlCommand(stnSqlText, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
               scmCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  Using dtTable As New clsDtOperatorAccess
                     sdaAdapter.Fill(dtTable)
                     If dtTable.Rows.Count > 0 Then drResultRow = CType(dtTable.Rows(0), clsDbOperatorAccess.clsDrOperatorAccess)
                  End Using
               End Using
            End Using
         Catch exError As Threading.ThreadAbortException
            tmMe.Exception(exError)
            Throw
         Catch exError As Exception
            tmMe.Exception(exError)
            Throw New ApplicationException("clsDbOperatorAccess.GetDataRow: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
         End Try
         Return drResultRow
      End Using
   End Function

   ''' <summary>
   ''' Returns every row of OperatorAccess as a typed table, read inside the given transaction; an
   ''' empty table comes back with no rows, not as Nothing.
   ''' </summary>
   Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction) As GalneVan.clsDbOperatorAccess.clsDtOperatorAccess

      Using tmMe As New modPerformance.TraceObject()
         Try
            Dim stnSqlText As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
            Using scmCommand As New SqlCommand(stnSqlText, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  GetDataTable = New clsDtOperatorAccess()
                  ' Fill maps the three selected columns onto the typed table's columns by name,
                  ' so the column names in the SELECT must keep matching that table.
                  sdaAdapter.Fill(GetDataTable)
               End Using
            End Using
         Catch exError As Threading.ThreadAbortException
            tmMe.Exception(exError)
            Throw
         Catch exError As Exception
            tmMe.Exception(exError)
            Throw New ApplicationException("clsDbOperatorAccess.GetDataTable: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Works like the parameterless GetDataTable but appends strOrderBy as the ORDER BY list; a
   ''' missing or empty strOrderBy falls back to '(SELECT NULL)'.
   ''' </summary>
   Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As GalneVan.clsDbOperatorAccess.clsDtOperatorAccess

      Using tmMe As New modPerformance.TraceObject()
         Try
            Dim stnSqlText As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
            Using scmCommand As New SqlCommand(stnSqlText, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  GetDataTableSort = New clsDtOperatorAccess()
                  sdaAdapter.Fill(GetDataTableSort)
               End Using
            End Using
         Catch exError As Threading.ThreadAbortException
            tmMe.Exception(exError)
            Throw
         Catch exError As Exception
            tmMe.Exception(exError)
            Throw New ApplicationException("clsDbOperatorAccess.GetDataTable: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
         End Try
      End Using
   End Function

   Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As GalneVan.clsDbOperatorAccess.clsDtOperatorAccess

      Using tmMe As New modPerformance.TraceObject()
         Try
            Dim alWhereParameters As New List(Of String)

            Dim stnSqlText As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               alWhereParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            If alWhereParameters.Count > 0 Then
               stnSqlText &= " WHERE " & Join(alWhereParameters.ToArray, " AND ")
            End If
            Using scmCommand As New SqlCommand(stnSqlText, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  GetDataTable = New clsDtOperatorAccess()
                  sdaAdapter.Fill(GetDataTable)
               End Using
            End Using
         Catch exError As Threading.ThreadAbortException
            tmMe.Exception(exError)
            Throw
         Catch exError As Exception
            tmMe.Exception(exError)
            Throw New ApplicationException("clsDbOperatorAccess.GetDataTable: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Combines the parameter filter of GetDataTable with strOrderBy; the WHERE text is completed
   ''' before ORDER BY is appended because SQL requires that clause order.
   ''' </summary>
   Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As GalneVan.clsDbOperatorAccess.clsDtOperatorAccess

      Using tmMe As New modPerformance.TraceObject()
         Try
            Dim alWhereParameters As New List(Of String)

            Dim stnSqlText As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               alWhereParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            If alWhereParameters.Count > 0 Then
               stnSqlText &= " WHERE " & Join(alWhereParameters.ToArray, " AND ")
            End If
            ' With no parameters and an empty strOrderBy, the text ends '... FROM [OperatorAccess]
            ' ORDER BY (SELECT NULL)', returning all rows in whatever order the server produces.
            stnSqlText &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
            Using scmCommand As New SqlCommand(stnSqlText, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  GetDataTableSort = New clsDtOperatorAccess()
                  sdaAdapter.Fill(GetDataTableSort)
               End Using
            End Using
         Catch exError As Threading.ThreadAbortException
            tmMe.Exception(exError)
            Throw
         Catch exError As Exception
            tmMe.Exception(exError)
            Throw New ApplicationException("clsDbOperatorAccess.GetDataTable: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
         End Try
      End Using
   End Function

#End Region

#End Region

End Class
