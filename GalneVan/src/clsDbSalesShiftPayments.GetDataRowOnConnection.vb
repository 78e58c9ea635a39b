' Reads rows of the SalesShiftPayments table into the class's typed DataSet, DataTable and DataRow
' types through a set of shared query methods. Each method starts from the same six-column SELECT.
' It then adds a WHERE clause, built either from the two key values or from SqlParameter objects
' the caller supplies, and may append an ORDER BY before filling the result with a SqlDataAdapter.
' The DataSet methods open and close their own connection from modGlobals.g_strConnectionString,
' while the DataRow and DataTable methods run on a connection the caller passes in. Every method
' runs inside a modPerformance.TraceObject, records any exception there and rethrows it wrapped in
' an ApplicationException, except thread aborts, which pass through unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesShiftPayments
#Region " Public Methods "
#Region " Enumerations "
#End Region
#Region " Public Constuctors and Destructors "
#End Region
#Region " Public Properties "
#End Region
#Region " Public Functions "
   ''' <summary>
   ''' Get a DataSet of records from the database table, based on the list of parameters
   ''' </summary>
   ''' <param name="aspParams">Arrary of parameters</param>
   ''' <param name="strOrderBy">String identifying the column(s) to order the records by</param>
   ''' <returns>Typed DataSet containing the table records</returns>
   Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesShiftPayments
      ' The trace object encloses the whole body, so its Using ends it on the normal return and on
      ' both rethrow paths, after the catches below have reported the failure to it.
      Using objTrace As New modPerformance.TraceObject
         Dim dsData As clsDsSalesShiftPayments
         Try
            ' Collects one "[column] op @param" condition per parameter; they are joined with AND,
            ' so a row is returned only when it meets every condition.
            Dim aspAllParams As New List(Of String)
            Dim strSql As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"
            ' The column is taken from the parameter's own name, so "@fldPaymentID" filters the
            ' fldPaymentID column; a name that matches no column makes the server reject the
            ' query, which surfaces as the wrapped ApplicationException below.
            For Each spParam As SqlParameter In aspParams
               ' Names without the '@' prefix are rejected before any SQL is built or sent,
               ' because the same name serves both as the bracketed column and as the placeholder
               ' in the SQL text.
               If spParam.ParameterName.StartsWith("@") = False Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' The operator follows the runtime type of Value: String values get LIKE, so any %
               ' or _ in them acts as a wildcard and a plain string without wildcards behaves like
               ' an exact match; Long, Decimal and other non-string values get =.
               If TypeOf spParam.Value Is String Then
                  ' Trim("@") strips '@' from both ends of the name, so "@fldSalesShiftID" holding
                  ' a String gives "[fldSalesShiftID] LIKE @fldSalesShiftID".
                  aspAllParams.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
               Else
                  aspAllParams.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
               End If
            Next
            ' With no parameters nothing is appended and the query returns every row of the table.
            If aspAllParams.Count > 0 Then
               ' Example: a Long "@fldSalesShiftID" followed by a String "@fldPaymentID" yields "
               ' WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] LIKE
               ' @fldPaymentID", with the conditions in the order the parameters were passed.
               strSql &= " WHERE " & Join(aspAllParams.ToArray, " AND ")
            End If

            ' strOrderBy goes into the SQL text as given, so it must be a valid ORDER BY list
            ' such as "[fldPaymentID] DESC".
            strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            ' By this point the text ends in an ORDER BY; when strOrderBy is Nothing or empty,
            ' "(SELECT NULL)" is used, which SQL Server accepts as a constant sort expression, so
            ' the rows come back in no defined order. The connection is owned here, opened at once
            ' and closed before the Using ends.
            Using clsConnection As New Data.SqlClient.SqlConnection(modGlobals.g_strConnectionString)
               clsConnection.Open()
               Using clsCmd As New Data.SqlClient.SqlCommand(strSql, clsConnection)
                  ' Sixty seconds; a slower query raises a timeout SqlException, which is wrapped
                  ' below like any other failure.
                  clsCmd.CommandTimeout = 60
                  ' The caller's SqlParameter objects are added exactly as passed, so their names
                  ' must match the placeholders built above. A SqlParameter can belong to only one
                  ' command's parameter collection at a time, so callers should pass new parameter
                  ' objects on each call.
                  clsCmd.Parameters.AddRange(aspParams)
                  Using clsDataAdapter As New Data.SqlClient.SqlDataAdapter(clsCmd)
                     ' A new typed DataSet is created on each call. The table-name argument makes
                     ' Fill load the rows into the DataSet's "SalesShiftPayments" table.
                     dsData = New clsDsSalesShiftPayments
                     clsDataAdapter.Fill(dsData, "SalesShiftPayments")
                  End Using
               End Using
               clsConnection.Close()
            End Using
         Catch exThreadAbort As Threading.ThreadAbortException
            ' Thread aborts are logged and rethrown unchanged, so they are not turned into an
            ' ApplicationException the way other errors are.
            objTrace.Exception(exThreadAbort)
            Throw
         Catch exp As Exception
            objTrace.Exception(exp)
            ' This path also carries the missing-'@' error raised above, with the original
            ' exception as InnerException. The message uses the GetDataSet label, so log searches
            ' for that label also find failures from this method.
            Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
         End Try
         ' Reached only when the Try block finished without an exception, so dsData has been
         ' assigned by this point.
         Return dsData
      End Using
   End Function
   ''' <summary>
   ''' Get a DataSet of records from the database table, based on the table's primary key
   ''' </summary>
   ''' <returns>Typed DataSet containing the table records</returns>
   Friend Shared Function GetDataSet(ByVal lngfldSalesShiftID As Long, ByVal lngfldPaymentID As Long) As clsDsSalesShiftPayments
      Using objTrace As New modPerformance.TraceObject
         Dim dsData As clsDsSalesShiftPayments
         Try
            ' Both key columns are compared with = against named parameters. When nothing matches,
            ' the returned DataSet holds an empty SalesShiftPayments table rather than Nothing.
            Dim strSql As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"
            Using clsConnection As New Data.SqlClient.SqlConnection(modGlobals.g_strConnectionString)
               clsConnection.Open()
               Using clsCmd As New Data.SqlClient.SqlCommand(strSql, clsConnection)
                  clsCmd.CommandTimeout = 60
                  ' AddWithValue infers the SQL type from the Long arguments, so both placeholders
                  ' are sent as bigint values.
                  clsCmd.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                  clsCmd.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                  Using clsDataAdapter As New Data.SqlClient.SqlDataAdapter(clsCmd)
                     dsData = New clsDsSalesShiftPayments
                     ' Each call fills a new DataSet, so the caller receives a separate copy of
                     ' the matching rows that later database changes do not update.
                     clsDataAdapter.Fill(dsData, "SalesShiftPayments")
                  End Using
               End Using
               clsConnection.Close()
            End Using
         Catch exThreadAbort As Threading.ThreadAbortException
            objTrace.Exception(exThreadAbort)
            Throw
         Catch exp As Exception
            objTrace.Exception(exp)
            Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
         End Try
         Return dsData
      End Using
   End Function
   ''' <summary>
   ''' Get a DataSet of records from the database table, based on the table's primary key
   ''' </summary>
   ''' <param name="lngfldSalesShiftID">Parameter of type long bigint, linking to fldSalesShiftID field</param>
   ''' <param name="lngfldPaymentID">Parameter of type long bigint, linking to fldPaymentID field</param>
   ''' <param name="strOrderBy">String identifying the column(s) to order the records by</param>
   ''' <returns>Typed DataSet containing the table records</returns>
   Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal lngfldSalesShiftID As Long, ByVal lngfldPaymentID As Long) As clsDsSalesShiftPayments
      Using objTrace As New modPerformance.TraceObject
         Dim dsData As clsDsSalesShiftPayments
         Try
            ' Only the sort list is spliced into the text, and the key values stay parameters.
            Dim strSql As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
            ' If strOrderBy was Nothing or empty, the text ends in ORDER BY (SELECT NULL), which
            ' leaves the row order to the server. This method takes the same key filter as
            ' GetDataSet but accepts a sort list.
            Using clsConnection As New Data.SqlClient.SqlConnection(modGlobals.g_strConnectionString)
               clsConnection.Open()
               Using clsCmd As New Data.SqlClient.SqlCommand(strSql, clsConnection)
                  clsCmd.CommandTimeout = 60
                  ' The key values go in as bigint parameters, the same way as in GetDataSet, so
                  ' only the ORDER BY part comes from caller text.
                  clsCmd.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                  clsCmd.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                  Using clsDataAdapter As New Data.SqlClient.SqlDataAdapter(clsCmd)
                     dsData = New clsDsSalesShiftPayments
                     clsDataAdapter.Fill(dsData, "SalesShiftPayments")
                  End Using
               End Using
               clsConnection.Close()
            End Using
         Catch exThreadAbort As Threading.ThreadAbortException
            objTrace.Exception(exThreadAbort)
            Throw
         Catch exp As Exception
            objTrace.Exception(exp)
            ' The error text uses the GetDataSet label, so failures here read the same as those
            ' from the unsorted overload.
            Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
         End Try
         Return dsData
      End Using
   End Function
   ''' <summary>
   ''' Get a DataSet of records from the database table, based on the table's primary key
   ''' </summary>
   ''' <param name="lngfldSalesShiftID">Parameter of type long bigint, linking to fldSalesShiftID field</param>
   ''' <param name="lngfldPaymentID">Parameter of type long bigint, linking to fldPaymentID field</param>
   ''' <returns>Typed DataSet containing the table records</returns>
   Friend Shared Function GetRecord(ByVal lngfldSalesShiftID As Long, ByVal lngfldPaymentID As Long) As clsDsSalesShiftPayments
      Using objTrace As New modPerformance.TraceObject
         Dim dsData As clsDsSalesShiftPayments
         Try
            ' GetDataSet with the two keys uses the same query, parameters and result type. Only
            ' the method label in the error message differs.
            Dim strSql As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"
            Using clsConnection As New Data.SqlClient.SqlConnection(modGlobals.g_strConnectionString)
               clsConnection.Open()
               Using clsCmd As New Data.SqlClient.SqlCommand(strSql, clsConnection)
                  clsCmd.CommandTimeout = 60
                  clsCmd.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                  clsCmd.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                  Using clsDataAdapter As New Data.SqlClient.SqlDataAdapter(clsCmd)
                     dsData = New clsDsSalesShiftPayments
                     ' No match leaves the typed table empty, so callers test its row count rather
                     ' than checking for Nothing.
                     clsDataAdapter.Fill(dsData, "SalesShiftPayments")
                  End Using
               End Using
               clsConnection.Close()
            End Using
         Catch exThreadAbort As Threading.ThreadAbortException
            objTrace.Exception(exThreadAbort)
            Throw
         Catch exp As Exception
            objTrace.Exception(exp)
            Throw New ApplicationException("clsDbSalesShiftPayments.GetRecord: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
         End Try
         Return dsData
      End Using
   End Function
   ''' <summary>
   ''' Filters the table by caller-supplied parameters, each turned into an exact = condition, and
   ''' returns the matches in a new typed DataSet on a connection it opens and closes itself.
   ''' </summary>
   Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesShiftPayments
      Using objTrace As New modPerformance.TraceObject
         Dim dsData As clsDsSalesShiftPayments
         Try
            Dim aspAllParams As New List(Of String)
            Dim strSql As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"
            For Each spParam As SqlParameter In aspParams
               If spParam.ParameterName.StartsWith("@") = False Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Unlike GetRecordLike, a String value is compared with = here, so a '%' in it is
               ' matched as a literal character, not as a wildcard.
               aspAllParams.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
            Next
            ' Passing no parameters leaves out the WHERE clause, so the DataSet receives every row
            ' of the table.
            If aspAllParams.Count > 0 Then
               strSql &= " WHERE " & Join(aspAllParams.ToArray, " AND ")
            End If
            Using clsConnection As New Data.SqlClient.SqlConnection(modGlobals.g_strConnectionString)
               clsConnection.Open()
               Using clsCmd As New Data.SqlClient.SqlCommand(strSql, clsConnection)
                  clsCmd.CommandTimeout = 60
                  ' The parameters are attached only after the loop has checked every name, so a
                  ' badly named parameter fails before a command or connection is used.
                  clsCmd.Parameters.AddRange(aspParams)
                  Using clsDataAdapter As New Data.SqlClient.SqlDataAdapter(clsCmd)
                     dsData = New clsDsSalesShiftPayments
                     clsDataAdapter.Fill(dsData, "SalesShiftPayments")
                  End Using
               End Using
               clsConnection.Close()
            End Using
         Catch exThreadAbort As Threading.ThreadAbortException
            objTrace.Exception(exThreadAbort)
            Throw
         Catch exp As Exception
            objTrace.Exception(exp)
            ' Rewrapped with the GetRecord label, the same as the key-based overload.
            Throw New ApplicationException("clsDbSalesShiftPayments.GetRecord: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
         End Try
         Return dsData
      End Using
   End Function
   ''' <summary>
   ''' Get a DataSet of records from the database table, based on the list of parameters
   ''' </summary>
   ''' <param name="aspParams">Arrary of parameters</param>
   ''' <returns>Typed DataSet containing the table records</returns>
   Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesShiftPayments
      Using objTrace As New modPerformance.TraceObject
         Dim dsData As clsDsSalesShiftPayments
         Try
            Dim aspAllParams As New List(Of String)
            Dim strSql As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"
            For Each spParam As SqlParameter In aspParams
               If spParam.ParameterName.StartsWith("@") = False Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' The LIKE/= choice matches GetDataSetLikeSort, but this method adds no ORDER BY,
               ' so the matching rows come in no defined order.
               If TypeOf spParam.Value Is String Then
                  aspAllParams.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
               Else
                  aspAllParams.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
               End If
            Next
            If aspAllParams.Count > 0 Then
               ' With a single String "@fldPaymentID" holding "5%", the clause becomes " WHERE
               ' [fldPaymentID] LIKE @fldPaymentID" and every row whose value converts to text
               ' beginning with 5 matches.
               strSql &= " WHERE " & Join(aspAllParams.ToArray, " AND ")
            End If
            Using clsConnection As New Data.SqlClient.SqlConnection(modGlobals.g_strConnectionString)
               clsConnection.Open()
               Using clsCmd As New Data.SqlClient.SqlCommand(strSql, clsConnection)
                  clsCmd.CommandTimeout = 60
                  clsCmd.Parameters.AddRange(aspParams)
                  Using clsDataAdapter As New Data.SqlClient.SqlDataAdapter(clsCmd)
                     dsData = New clsDsSalesShiftPayments
                     clsDataAdapter.Fill(dsData, "SalesShiftPayments")
                  End Using
               End Using
               clsConnection.Close()
            End Using
         Catch exThreadAbort As Threading.ThreadAbortException
            objTrace.Exception(exThreadAbort)
            Throw
         Catch exp As Exception
            objTrace.Exception(exp)
            ' The message carries the GetRecord label, so errors from this method and from both
            ' GetRecord overloads read alike.
            Throw New ApplicationException("clsDbSalesShiftPayments.GetRecord: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
         End Try
         Return dsData
      End Using
   End Function
   ''' <summary>
   ''' Get a DataRow from the database record, based on the passed-in connection
   ''' </summary>
   ''' <param name="scConnection">SQL Connection for accessing the SQL Server</param>
   ''' <returns>Typed DataRow containing the table record</returns>
   Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDbSalesShiftPayments.clsDrSalesShiftPayments
      Using objTrace As New modPerformance.TraceObject
         Dim objDrData As clsDbSalesShiftPayments.clsDrSalesShiftPayments = Nothing
         Try
            ' There is no WHERE clause, so every row of the table is read into dtData even though
            ' only the first is returned.
            Dim strSql As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"
            ' Runs on the caller's connection. SqlDataAdapter.Fill opens a closed connection and
            ' closes it again afterwards, and it leaves an already open connection open, so either
            ' state works and the caller keeps ownership.
            Using clsCmd As New Data.SqlClient.SqlCommand(strSql, scConnection)
               clsCmd.CommandTimeout = 60
               Using clsDataAdapter As New Data.SqlClient.SqlDataAdapter(clsCmd)
                  ' A new typed table of this class's own table type receives the rows, which lets
                  ' the first row be cast to the typed row class below.
                  Using dtData As New clsDtSalesShiftPayments
                     clsDataAdapter.Fill(dtData)
                     ' An empty table leaves objDrData as Nothing, so callers must check for
                     ' Nothing before reading fields.
                     If dtData.Rows.Count > 0 Then
                        ' There is no ORDER BY, so which row comes first is not defined.
                        objDrData = CType(dtData.Rows(0), clsDbSalesShiftPayments.clsDrSalesShiftPayments)
                     End If
                  End Using
               End Using
            End Using
         Catch exThreadAbort As Threading.ThreadAbortException
            objTrace.Exception(exThreadAbort)
            Throw
         Catch exp As Exception
            objTrace.Exception(exp)
            Throw New ApplicationException("clsDbSalesShiftPayments.GetDataRow: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
         End Try
         Return objDrData
      End Using
   End Function

   ''' <summary>
   ''' Returns the first row that meets every = condition built from the parameters, using the
   ''' caller's connection, or Nothing when no row matches.
   ''' </summary>
   Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbSalesShiftPayments.clsDrSalesShiftPayments
      Using objTrace As New modPerformance.TraceObject
         Dim objDrData As clsDbSalesShiftPayments.clsDrSalesShiftPayments = Nothing
         Try
            Dim aspAllParams As New List(Of String)
            Dim strSql As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"
            For Each spParam As SqlParameter In aspParams
               If spParam.ParameterName.StartsWith("@") = False Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Always an exact = comparison, whatever the value's type, unlike GetDataRowLike.
               aspAllParams.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
            Next
            ' With no parameters this overload behaves like the single-argument GetDataRow and
            ' returns an arbitrary first row of the whole table.
            If aspAllParams.Count > 0 Then
               strSql &= " WHERE " & Join(aspAllParams.ToArray, " AND ")
            End If
            Using clsCmd As New Data.SqlClient.SqlCommand(strSql, scConnection)
               clsCmd.CommandTimeout = 60
               clsCmd.Parameters.AddRange(aspParams)
               Using clsDataAdapter As New Data.SqlClient.SqlDataAdapter(clsCmd)
                  Using dtData As New clsDtSalesShiftPayments
                     clsDataAdapter.Fill(dtData)
                     ' When several rows match, only the first is kept and the rest are discarded
                     ' with the temporary table.
                     If dtData.Rows.Count > 0 Then
                        objDrData = CType(dtData.Rows(0), clsDbSalesShiftPayments.clsDrSalesShiftPayments)
                     End If
                  End Using
               End Using
            End Using
         Catch exThreadAbort As Threading.ThreadAbortException
            objTrace.Exception(exThreadAbort)
            Throw
         Catch exp As Exception
            objTrace.Exception(exp)
            Throw New ApplicationException("clsDbSalesShiftPayments.GetDataRow: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
         End Try
         Return objDrData
      End Using
   End Function
   ''' <summary>
   ''' Works like the parameter overload of GetDataRow, except that String values are matched with
   ''' LIKE. This means a wildcard pattern can select a row, and the first match wins.
   ''' </summary>
   Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbSalesShiftPayments.clsDrSalesShiftPayments
      Using objTrace As New modPerformance.TraceObject
         Dim objDrData As clsDbSalesShiftPayments.clsDrSalesShiftPayments = Nothing
         Try
            Dim aspAllParams As New List(Of String)
            Dim strSql As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"
            For Each spParam As SqlParameter In aspParams
               If spParam.ParameterName.StartsWith("@") = False Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' The same type test as the other Like methods: only values whose runtime type is
               ' String switch the operator to LIKE.
               If TypeOf spParam.Value Is String Then
                  aspAllParams.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
               Else
                  aspAllParams.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
               End If
            Next
            If aspAllParams.Count > 0 Then
               strSql &= " WHERE " & Join(aspAllParams.ToArray, " AND ")
            End If
            Using clsCmd As New Data.SqlClient.SqlCommand(strSql, scConnection)
               clsCmd.CommandTimeout = 60
               clsCmd.Parameters.AddRange(aspParams)
               Using clsDataAdapter As New Data.SqlClient.SqlDataAdapter(clsCmd)
                  Using dtData As New clsDtSalesShiftPayments
                     clsDataAdapter.Fill(dtData)
                     If dtData.Rows.Count > 0 Then
                        objDrData = CType(dtData.Rows(0), clsDbSalesShiftPayments.clsDrSalesShiftPayments)
                     End If
                  End Using
               End Using
            End Using
         Catch exThreadAbort As Threading.ThreadAbortException
            objTrace.Exception(exThreadAbort)
            Throw
         Catch exp As Exception
            objTrace.Exception(exp)
            ' The error is labelled GetDataRow, the same as both GetDataRow overloads.
            Throw New ApplicationException("clsDbSalesShiftPayments.GetDataRow: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
         End Try
         Return objDrData
      End Using
   End Function
   ''' <summary>
   ''' Get a DataRow from the database table, based on the table's primary key
   ''' </summary>
   ''' <param name="scConnection">SQL Connection for accessing the SQL Server</param>
   ''' <param name="lngfldSalesShiftID">Parameter of type long bigint, linking to fldSalesShiftID field</param>
   ''' <param name="lngfldPaymentID">Parameter of type long bigint, linking to fldPaymentID field</param>
   ''' <returns>Typed DataRow containing the table record</returns>
   Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal lngfldSalesShiftID As Long, ByVal lngfldPaymentID As Long) As clsDbSalesShiftPayments.clsDrSalesShiftPayments
      Using objTrace As New modPerformance.TraceObject
         Dim objDrData As clsDbSalesShiftPayments.clsDrSalesShiftPayments = Nothing
         Try
            ' Both key values must match exactly; the two-part filter narrows the result to the
            ' rows for one shift and one payment.
            Dim strSql As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"
            Using clsCmd As New Data.SqlClient.SqlCommand(strSql, scConnection)
               clsCmd.CommandTimeout = 60
               ' The Long arguments become bigint parameters, so the caller's values are never
               ' spliced into the SQL text.
               clsCmd.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
               clsCmd.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
               Using clsDataAdapter As New Data.SqlClient.SqlDataAdapter(clsCmd)
                  Using dtData As New clsDtSalesShiftPayments
                     clsDataAdapter.Fill(dtData)
                     ' When no row has this key pair, Nothing is returned instead of raising an
                     ' error.
                     If dtData.Rows.Count > 0 Then
                        objDrData = CType(dtData.Rows(0), clsDbSalesShiftPayments.clsDrSalesShiftPayments)
                     End If
                  End Using
               End Using
            End Using
         Catch exThreadAbort As Threading.ThreadAbortException
            objTrace.Exception(exThreadAbort)
            Throw
         Catch exp As Exception
            objTrace.Exception(exp)
            Throw New ApplicationException("clsDbSalesShiftPayments.GetDataRow: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
         End Try
         Return objDrData
      End Using
   End Function
   ''' <summary>
   ''' Get a DataTable of records from the database table
   ''' </summary>
   ''' <param name="scConnection">SQL Connection for accessing the SQL Server</param>
   ''' <returns>Typed datatable containing the table records</returns>
   Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDbSalesShiftPayments.clsDtSalesShiftPayments
      Using objTrace As New modPerformance.TraceObject
         Dim dtData As clsDbSalesShiftPayments.clsDtSalesShiftPayments
         Try
            ' Reads the whole table with no filter and no ORDER BY, so the row order is whatever
            ' the server returns.
            Dim strSql As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"
            Using clsCmd As New Data.SqlClient.SqlCommand(strSql, scConnection)
               clsCmd.CommandTimeout = 60
               Using clsDataAdapter As New Data.SqlClient.SqlDataAdapter(clsCmd)
                  ' A new table is created on each call and handed to the caller, who then holds
                  ' the only reference to it.
                  dtData = New clsDtSalesShiftPayments
                  ' Fill uses the caller's connection and opens and closes it only when it was
                  ' closed on entry.
                  clsDataAdapter.Fill(dtData)
               End Using
            End Using

         Catch exThreadAbort As Threading.ThreadAbortException
            objTrace.Exception(exThreadAbort)
            Throw
         Catch exp As Exception
            objTrace.Exception(exp)
            Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
         End Try
         Return dtData
      End Using
   End Function

   ''' <summary>
   ''' Get a DataTable of records from the database table
   ''' </summary>
   ''' <param name="strOrderBy">String identifying the column(s) to order the records by</param>
   ''' <param name="scConnection">SQL Connection for accessing the SQL Server</param>
   ''' <returns>Typed datatable containing the table records</returns>
   Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDbSalesShiftPayments.clsDtSalesShiftPayments
      Using objTrace As New modPerformance.TraceObject
         Dim dtData As clsDbSalesShiftPayments.clsDtSalesShiftPayments
         Try
            ' strOrderBy is appended as given, so it must be a valid ORDER BY list.
            Dim strSql As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]" & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
            ' Example: "[fldSalesShiftPaymentAmount] DESC" gives "... FROM [SalesShiftPayments]
            ' ORDER BY [fldSalesShiftPaymentAmount] DESC", while Nothing or "" gives "ORDER BY
            ' (SELECT NULL)".
            Using clsCmd As New Data.SqlClient.SqlCommand(strSql, scConnection)
               clsCmd.CommandTimeout = 60
               Using clsDataAdapter As New Data.SqlClient.SqlDataAdapter(clsCmd)
                  dtData = New clsDtSalesShiftPayments
                  ' The table's rows keep the order set by the ORDER BY, so the caller can read
                  ' them by index in the requested order.
                  clsDataAdapter.Fill(dtData)
               End Using
            End Using

         Catch exThreadAbort As Threading.ThreadAbortException
            objTrace.Exception(exThreadAbort)
            Throw
         Catch exp As Exception
            objTrace.Exception(exp)
            ' The GetDataTable label is shared with the unsorted overloads.
            Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
         End Try
         Return dtData
      End Using
   End Function
   ''' <summary>
   ''' Returns every row that meets all = conditions built from the parameters, in a new typed
   ''' table, using the caller's connection. With no parameters it returns the whole table, the same
   ''' as the single-argument overload.
   ''' </summary>
   Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbSalesShiftPayments.clsDtSalesShiftPayments
      Using objTrace As New modPerformance.TraceObject
         Dim dtData As clsDbSalesShiftPayments.clsDtSalesShiftPayments
         Try
            Dim aspAllParams As New List(Of String)
            Dim strSql As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"
            For Each spParam As SqlParameter In aspParams
               If spParam.ParameterName.StartsWith("@") = False Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' String values get = here as well, so this overload has no wildcard matching.
               aspAllParams.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
            Next
            If aspAllParams.Count > 0 Then
               strSql &= " WHERE " & Join(aspAllParams.ToArray, " AND ")
            End If
            Using clsCmd As New Data.SqlClient.SqlCommand(strSql, scConnection)
               clsCmd.CommandTimeout = 60
               ' The parameter objects join this command's collection and are subject to the same
               ' one-collection rule as in the DataSet methods.
               clsCmd.Parameters.AddRange(aspParams)
               Using clsDataAdapter As New Data.SqlClient.SqlDataAdapter(clsCmd)
                  dtData = New clsDtSalesShiftPayments
                  clsDataAdapter.Fill(dtData)
               End Using
            End Using
         Catch exThreadAbort As Threading.ThreadAbortException
            objTrace.Exception(exThreadAbort)
            Throw
         Catch exp As Exception
            objTrace.Exception(exp)
            Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
         End Try
         ' A filter that matches nothing returns an empty table, not Nothing.
         Return dtData
      End Using
   End Function
#End Region
#Region " Public Subs "
#End Region
#End Region
End Class
