' Reads rows of the SalesShift table into a DataSet table named "SalesShift", and deletes single
' rows by ID. The Fill, FillSort, FillLike and FillLikeSort overloads all select the same seven
' columns. They differ in how they narrow the rows (not at all, by one ID, by equality per
' SqlParameter, or by LIKE for string-valued parameters), in whether they append an ORDER BY, and
' in whether the command joins a caller's SqlTransaction. Each read runs on a connection the
' caller supplies, through a SqlCommand with a 60-second timeout and a SqlDataAdapter. Failures go
' to a TraceObject and are rethrown wrapped in ApplicationException, except thread aborts, which
' pass through unchanged. Delete instead opens and closes its own connection.
Option Explicit On
Option Infer Off
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesShift

#Region "Fill"

   ''' <summary>
   ''' Loads every shift row, ordered by strOrderBy. That text is appended as SQL straight after
   ''' ORDER BY, so it must be a valid column list such as "[fldSalesShiftOpenDate] DESC".
   ''' </summary>
   Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                              ByVal strOrderBy As String, _
                              ByVal scConnection As SqlConnection)

      ' The TraceObject lives for the whole call and is disposed at End Using, after the catch
      ' blocks have handed it any exception, so it receives the failure before the rethrow leaves
      ' the method.
      Using objTraceObject As New TraceObject

         Try
            ' When strOrderBy is Nothing or empty, ORDER BY (SELECT NULL) keeps the statement
            ' valid without imposing any order, so SQL Server may return rows in any sequence. For
            ' example, strOrderBy = "[fldSalesShiftID]" yields "...FROM [SalesShift] ORDER BY
            ' [fldSalesShiftID]".
            Dim strSQL As String = "SELECT " & _
                                   "[fldSalesShiftID], " & _
                                   "[fldSalesShiftOpenDate], " & _
                                   "[fldSalesShiftCloseDate], " & _
                                   "[fldSalesShiftClosed], " & _
                                   "[fldSalesShiftComputerName], " & _
                                   "[fldSalesShiftNote], " & _
                                   "[fldSalesShiftExported] " & _
                                   "FROM [SalesShift] " & _
                                   "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scmCommand As New SqlCommand(strSQL, scConnection)
               ' Sixty seconds doubles the SqlCommand default of 30, giving large unfiltered reads
               ' more time before a timeout SqlException ends the call.
               scmCommand.CommandTimeout = 60

               Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                  ' SqlDataAdapter.Fill opens scConnection if it is closed and closes it again
                  ' afterwards, but it leaves an already open connection open, so the caller keeps
                  ' control of the connection state. Rows go into the "SalesShift" table of
                  ' dsDataSet, which is created if it is missing. If that table already has a
                  ' primary key, rows with a matching key are refreshed rather than duplicated.
                  sdaDataAdapter.Fill(dsDataSet, "SalesShift")
               End Using
            End Using

         Catch ex As System.Threading.ThreadAbortException
            ' Thread aborts are logged and then rethrown with a bare Throw, which keeps their type
            ' and stack trace so the wrapping below cannot present them as an ordinary data error.
            objTraceObject.Exception(ex)
            Throw

         Catch ex As Exception
            ' Any other failure, such as bad ORDER BY text, a timeout or a connection that cannot
            ' open, is logged and rethrown as ApplicationException. That exception carries the
            ' server message and keeps the original exception as InnerException.
            objTraceObject.Exception(ex)
            Throw New ApplicationException("clsDbSalesShift.Fill: Error retrieving " & _
                                           "data from table ""SalesShift"": " & ex.Message, _
                                           ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Filters with one equality test per supplied parameter and takes each column name from the
   ''' parameter name. A call written as Fill(ds, conn) with no parameters matches only this
   ''' overload and loads every row, unordered.
   ''' </summary>
   Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                          ByVal scConnection As SqlConnection, _
                          ByVal ParamArray aspParams() As SqlParameter)

      Using objTraceObject As New TraceObject

         Try
            Dim strSQL As String
            Dim spParam As SqlParameter
            ' Collects one WHERE condition per parameter. The list stays empty when no parameters
            ' are passed, and the query then has no WHERE clause.
            Dim lst As New List(Of String)

            strSQL = "SELECT " & _
                     "[fldSalesShiftID], " & _
                     "[fldSalesShiftOpenDate], " & _
                     "[fldSalesShiftCloseDate], " & _
                     "[fldSalesShiftClosed], " & _
                     "[fldSalesShiftComputerName], " & _
                     "[fldSalesShiftNote], " & _
                     "[fldSalesShiftExported] " & _
                     "FROM [SalesShift]"

            ' Each parameter name must be "@" followed by an exact column name of SalesShift,
            ' because the same name both picks the column and binds the value.
            For Each spParam In aspParams
               ' The check runs before any SQL is sent, so one badly named parameter rejects the
               ' whole call with an ApplicationException, which the outer catch then wraps a
               ' second time.
               If Not spParam.ParameterName.StartsWith("@") Then _
                 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

               ' Trim("@"c) strips leading and trailing '@' characters to get the column. For
               ' example, "@fldSalesShiftClosed" becomes "[fldSalesShiftClosed] =
               ' @fldSalesShiftClosed".
               lst.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            ' Conditions are joined with AND, so a row must meet all of them. With
            ' "@fldSalesShiftClosed" and "@fldSalesShiftExported" the text ends "WHERE
            ' [fldSalesShiftClosed] = @fldSalesShiftClosed AND [fldSalesShiftExported] =
            ' @fldSalesShiftExported".
            If lst.Count > 0 Then strSQL &= " WHERE " & Join(lst.ToArray, " AND ")

            Using scmCommand As New SqlCommand(strSQL, scConnection)
               scmCommand.CommandTimeout = 60
               ' The caller's own SqlParameter objects are attached here, not copies of them.
               ' ADO.NET allows a parameter in only one command's collection at a time, so the
               ' same instances cannot be added to another command while this one still holds
               ' them.
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                  sdaDataAdapter.Fill(dsDataSet, "SalesShift")
               End Using
            End Using

         Catch ex As System.Threading.ThreadAbortException
            objTraceObject.Exception(ex)
            Throw

         Catch ex As Exception
            objTraceObject.Exception(ex)
            Throw New ApplicationException("clsDbSalesShift.Fill: Error retrieving " & _
                                           "data from table ""SalesShift"": " & ex.Message, _
                                           ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Works like the parameterised Fill, but the ORDER BY goes after the WHERE clause, because SQL
   ''' Server requires ORDER BY to come last in the statement.
   ''' </summary>
   Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                              ByVal strOrderBy As String, _
                              ByVal scConnection As SqlConnection, _
                              ByVal ParamArray aspParams() As SqlParameter)

      Using objTraceObject As New TraceObject

         Try
            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim lst As New List(Of String)

            strSQL = "SELECT " & _
                     "[fldSalesShiftID], " & _
                     "[fldSalesShiftOpenDate], " & _
                     "[fldSalesShiftCloseDate], " & _
                     "[fldSalesShiftClosed], " & _
                     "[fldSalesShiftComputerName], " & _
                     "[fldSalesShiftNote], " & _
                     "[fldSalesShiftExported] " & _
                     "FROM [SalesShift]"

            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then _
                 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

               lst.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            If lst.Count > 0 Then strSQL &= " WHERE " & Join(lst.ToArray, " AND ")
            ' An empty or missing strOrderBy falls back to (SELECT NULL), so the filtered
            ' statement stays valid but the row order is unspecified.
            strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scmCommand As New SqlCommand(strSQL, scConnection)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                  sdaDataAdapter.Fill(dsDataSet, "SalesShift")
               End Using
            End Using

         Catch ex As System.Threading.ThreadAbortException
            objTraceObject.Exception(ex)
            Throw

         Catch ex As Exception
            objTraceObject.Exception(ex)
            Throw New ApplicationException("clsDbSalesShift.Fill: Error retrieving " & _
                                           "data from table ""SalesShift"": " & ex.Message, _
                                           ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Works like the parameterised Fill, except that string-valued parameters are compared with
   ''' LIKE, so the caller can put wildcards such as % or _ in the value.
   ''' </summary>
   Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, _
                              ByVal scConnection As SqlConnection, _
                              ByVal ParamArray aspParams() As SqlParameter)

      Using objTraceObject As New TraceObject

         Try
            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim lst As New List(Of String)

            strSQL = "SELECT " & _
                     "[fldSalesShiftID], " & _
                     "[fldSalesShiftOpenDate], " & _
                     "[fldSalesShiftCloseDate], " & _
                     "[fldSalesShiftClosed], " & _
                     "[fldSalesShiftComputerName], " & _
                     "[fldSalesShiftNote], " & _
                     "[fldSalesShiftExported] " & _
                     "FROM [SalesShift]"

            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then _
                 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

               ' The test checks the runtime type of Value, not DbType. Only a String gets LIKE,
               ' while a number, a Boolean, DBNull or Nothing gets "=". For example, Value "%POS%"
               ' on "@fldSalesShiftComputerName" gives "[fldSalesShiftComputerName] LIKE
               ' @fldSalesShiftComputerName", which matches any computer name containing POS.
               If TypeOf spParam.Value Is String Then
                  lst.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  ' Non-string values such as Long IDs, Boolean flags or dates keep an exact
                  ' equality test. Under SQL Server's default ANSI_NULLS setting, "=" against a
                  ' DBNull value matches no rows.
                  lst.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next
            If lst.Count > 0 Then strSQL &= " WHERE " & Join(lst.ToArray, " AND ")

            Using scmCommand As New SqlCommand(strSQL, scConnection)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                  sdaDataAdapter.Fill(dsDataSet, "SalesShift")
               End Using
            End Using

         Catch ex As System.Threading.ThreadAbortException
            objTraceObject.Exception(ex)
            Throw

         Catch ex As Exception
            objTraceObject.Exception(ex)
            Throw New ApplicationException("clsDbSalesShift.Fill: Error retrieving " & _
                                           "data from table ""SalesShift"": " & ex.Message, _
                                           ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Combines FillLike's per-type filtering with FillSort's ordering. The WHERE clause is built
   ''' first and the order text is appended after it.
   ''' </summary>
   Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, _
                                  ByVal strOrderBy As String, _
                                  ByVal scConnection As SqlConnection, _
                                  ByVal ParamArray aspParams() As SqlParameter)

      Using objTraceObject As New TraceObject

         Try
            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim lst As New List(Of String)

            strSQL = "SELECT " & _
                     "[fldSalesShiftID], " & _
                     "[fldSalesShiftOpenDate], " & _
                     "[fldSalesShiftCloseDate], " & _
                     "[fldSalesShiftClosed], " & _
                     "[fldSalesShiftComputerName], " & _
                     "[fldSalesShiftNote], " & _
                     "[fldSalesShiftExported] " & _
                     "FROM [SalesShift]"

            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then _
                 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

               If TypeOf spParam.Value Is String Then
                  lst.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  lst.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next
            If lst.Count > 0 Then strSQL &= " WHERE " & Join(lst.ToArray, " AND ")
            ' The order text always follows the filter conditions. For example, strOrderBy =
            ' "[fldSalesShiftCloseDate], [fldSalesShiftID]" makes the statement end "... WHERE ...
            ' ORDER BY [fldSalesShiftCloseDate], [fldSalesShiftID]".
            strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scmCommand As New SqlCommand(strSQL, scConnection)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                  sdaDataAdapter.Fill(dsDataSet, "SalesShift")
               End Using
            End Using

         Catch ex As System.Threading.ThreadAbortException
            objTraceObject.Exception(ex)
            Throw

         Catch ex As Exception
            objTraceObject.Exception(ex)
            Throw New ApplicationException("clsDbSalesShift.Fill: Error retrieving " & _
                                           "data from table ""SalesShift"": " & ex.Message, _
                                           ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Loads the rows whose key equals lngfldSalesShiftID. An ID that matches nothing adds no rows
   ''' to the DataSet table and raises no error.
   ''' </summary>
   Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                          ByVal scConnection As SqlConnection, _
                          ByVal lngfldSalesShiftID As Long)

      Using objTraceObject As New TraceObject

         Try
            Dim strSQL As String = "SELECT " & _
                                   "[fldSalesShiftID], " & _
                                   "[fldSalesShiftOpenDate], " & _
                                   "[fldSalesShiftCloseDate], " & _
                                   "[fldSalesShiftClosed], " & _
                                   "[fldSalesShiftComputerName], " & _
                                   "[fldSalesShiftNote], " & _
                                   "[fldSalesShiftExported] " & _
                                   "FROM [SalesShift] " & _
                                   "WHERE [fldSalesShiftID] = @fldSalesShiftID"

            Using scmCommand As New SqlCommand(strSQL, scConnection)
               scmCommand.CommandTimeout = 60
               ' AddWithValue infers SqlDbType.BigInt from the Long argument, so the key is
               ' compared as a 64-bit integer. For ID 42, the command runs WHERE [fldSalesShiftID]
               ' = @fldSalesShiftID with @fldSalesShiftID bound to 42.
               scmCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)

               Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                  sdaDataAdapter.Fill(dsDataSet, "SalesShift")
               End Using
            End Using

         Catch ex As System.Threading.ThreadAbortException
            objTraceObject.Exception(ex)
            Throw

         Catch ex As Exception
            objTraceObject.Exception(ex)
            Throw New ApplicationException("clsDbSalesShift.Fill: Error retrieving " & _
                                           "data from table ""SalesShift"": " & ex.Message, _
                                           ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Adds an ORDER BY to the single-ID lookup. It only changes the result when more than one row
   ''' has that ID; with one match or none, the ordering has no visible effect.
   ''' </summary>
   Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                              ByVal strOrderBy As String, _
                              ByVal scConnection As SqlConnection, _
                              ByVal lngfldSalesShiftID As Long)

      Using objTraceObject As New TraceObject

         Try
            Dim strSQL As String = "SELECT " & _
                                   "[fldSalesShiftID], " & _
                                   "[fldSalesShiftOpenDate], " & _
                                   "[fldSalesShiftCloseDate], " & _
                                   "[fldSalesShiftClosed], " & _
                                   "[fldSalesShiftComputerName], " & _
                                   "[fldSalesShiftNote], " & _
                                   "[fldSalesShiftExported] " & _
                                   "FROM [SalesShift] " & _
                                   "WHERE [fldSalesShiftID] = @fldSalesShiftID" & _
                                   " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scmCommand As New SqlCommand(strSQL, scConnection)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)

               Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                  sdaDataAdapter.Fill(dsDataSet, "SalesShift")
               End Using
            End Using

         Catch ex As System.Threading.ThreadAbortException
            objTraceObject.Exception(ex)
            Throw

         Catch ex As Exception
            objTraceObject.Exception(ex)
            Throw New ApplicationException("clsDbSalesShift.Fill: Error retrieving " & _
                                           "data from table ""SalesShift"": " & ex.Message, _
                                           ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Loads every row inside the caller's transaction. SqlClient requires a command on a connection
   ''' with a pending local transaction to carry that transaction, or execution throws
   ''' InvalidOperationException, so these overloads are needed when reading while a transaction is
   ''' open on scConnection.
   ''' </summary>
   Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                          ByVal scConnection As SqlConnection, _
                          ByVal stTransaction As SqlTransaction)

      Using objTraceObject As New TraceObject

         Try
            Dim strSQL As String = "SELECT " & _
                                   "[fldSalesShiftID], " & _
                                   "[fldSalesShiftOpenDate], " & _
                                   "[fldSalesShiftCloseDate], " & _
                                   "[fldSalesShiftClosed], " & _
                                   "[fldSalesShiftComputerName], " & _
                                   "[fldSalesShiftNote], " & _
                                   "[fldSalesShiftExported] " & _
                                   "FROM [SalesShift]"

            ' Passing stTransaction ties the read to that transaction, so the read sees the
            ' transaction's own uncommitted changes. stTransaction must belong to scConnection.
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60

               Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                  sdaDataAdapter.Fill(dsDataSet, "SalesShift")
               End Using
            End Using

         Catch ex As System.Threading.ThreadAbortException
            objTraceObject.Exception(ex)
            Throw

         Catch ex As Exception
            objTraceObject.Exception(ex)
            Throw New ApplicationException("clsDbSalesShift.Fill: Error retrieving " & _
                                           "data from table ""SalesShift"": " & ex.Message, _
                                           ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Transaction-bound version of the unfiltered FillSort, with the same (SELECT NULL) fallback
   ''' when no order text is given.
   ''' </summary>
   Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                              ByVal strOrderBy As String, _
                              ByVal scConnection As SqlConnection, _
                              ByVal stTransaction As SqlTransaction)

      Using objTraceObject As New TraceObject

         Try
            Dim strSQL As String = "SELECT " & _
                                   "[fldSalesShiftID], " & _
                                   "[fldSalesShiftOpenDate], " & _
                                   "[fldSalesShiftCloseDate], " & _
                                   "[fldSalesShiftClosed], " & _
                                   "[fldSalesShiftComputerName], " & _
                                   "[fldSalesShiftNote], " & _
                                   "[fldSalesShiftExported] " & _
                                   "FROM [SalesShift]" & _
                                   " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60

               Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                  sdaDataAdapter.Fill(dsDataSet, "SalesShift")
               End Using
            End Using

         Catch ex As System.Threading.ThreadAbortException
            objTraceObject.Exception(ex)
            Throw

         Catch ex As Exception
            objTraceObject.Exception(ex)
            Throw New ApplicationException("clsDbSalesShift.Fill: Error retrieving " & _
                                           "data from table ""SalesShift"": " & ex.Message, _
                                           ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Transaction-bound version of the equality-filtered Fill. The WHERE clause follows the same
   ''' parameter-name rules, and with no parameters the call loads all rows within the transaction.
   ''' </summary>
   Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                          ByVal scConnection As SqlConnection, _
                          ByVal stTransaction As SqlTransaction, _
                          ByVal ParamArray aspParams() As SqlParameter)

      Using objTraceObject As New TraceObject

         Try
            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim lst As New List(Of String)

            strSQL = "SELECT " & _
                     "[fldSalesShiftID], " & _
                     "[fldSalesShiftOpenDate], " & _
                     "[fldSalesShiftCloseDate], " & _
                     "[fldSalesShiftClosed], " & _
                     "[fldSalesShiftComputerName], " & _
                     "[fldSalesShiftNote], " & _
                     "[fldSalesShiftExported] " & _
                     "FROM [SalesShift]"

            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then _
                 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

               lst.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            If lst.Count > 0 Then strSQL &= " WHERE " & Join(lst.ToArray, " AND ")

            ' The constructor's third argument sets Transaction before the parameters are
            ' attached. The adapter then runs the query on the caller's open connection and leaves
            ' that connection open.
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                  sdaDataAdapter.Fill(dsDataSet, "SalesShift")
               End Using
            End Using

         Catch ex As System.Threading.ThreadAbortException
            objTraceObject.Exception(ex)
            Throw

         Catch ex As Exception
            objTraceObject.Exception(ex)
            Throw New ApplicationException("clsDbSalesShift.Fill: Error retrieving " & _
                                           "data from table ""SalesShift"": " & ex.Message, _
                                           ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Transaction-bound filtered and sorted load. The statement takes the form SELECT ... FROM
   ''' [SalesShift] WHERE ... ORDER BY ..., and the WHERE part is left out when no parameters are
   ''' passed.
   ''' </summary>
   Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                              ByVal strOrderBy As String, _
                              ByVal scConnection As SqlConnection, _
                              ByVal stTransaction As SqlTransaction, _
                              ByVal ParamArray aspParams() As SqlParameter)

      Using objTraceObject As New TraceObject

         Try
            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim lst As New List(Of String)

            strSQL = "SELECT " & _
                     "[fldSalesShiftID], " & _
                     "[fldSalesShiftOpenDate], " & _
                     "[fldSalesShiftCloseDate], " & _
                     "[fldSalesShiftClosed], " & _
                     "[fldSalesShiftComputerName], " & _
                     "[fldSalesShiftNote], " & _
                     "[fldSalesShiftExported] " & _
                     "FROM [SalesShift]"

            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then _
                 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

               lst.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            If lst.Count > 0 Then strSQL &= " WHERE " & Join(lst.ToArray, " AND ")
            strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                  sdaDataAdapter.Fill(dsDataSet, "SalesShift")
               End Using
            End Using

         Catch ex As System.Threading.ThreadAbortException
            objTraceObject.Exception(ex)
            Throw

         Catch ex As Exception
            objTraceObject.Exception(ex)
            Throw New ApplicationException("clsDbSalesShift.Fill: Error retrieving " & _
                                           "data from table ""SalesShift"": " & ex.Message, _
                                           ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Transaction-bound version of FillLike. String-valued parameters become LIKE tests, all other
   ''' values become equality tests, and the tests are joined with AND.
   ''' </summary>
   Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, _
                              ByVal scConnection As SqlConnection, _
                              ByVal stTransaction As SqlTransaction, _
                              ByVal ParamArray aspParams() As SqlParameter)

      Using objTraceObject As New TraceObject

         Try
            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim lst As New List(Of String)

            strSQL = "SELECT " & _
                     "[fldSalesShiftID], " & _
                     "[fldSalesShiftOpenDate], " & _
                     "[fldSalesShiftCloseDate], " & _
                     "[fldSalesShiftClosed], " & _
                     "[fldSalesShiftComputerName], " & _
                     "[fldSalesShiftNote], " & _
                     "[fldSalesShiftExported] " & _
                     "FROM [SalesShift]"

            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then _
                 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

               If TypeOf spParam.Value Is String Then
                  lst.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  lst.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next
            If lst.Count > 0 Then strSQL &= " WHERE " & Join(lst.ToArray, " AND ")

            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                  sdaDataAdapter.Fill(dsDataSet, "SalesShift")
               End Using
            End Using

         Catch ex As System.Threading.ThreadAbortException
            objTraceObject.Exception(ex)
            Throw

         Catch ex As Exception
            objTraceObject.Exception(ex)
            Throw New ApplicationException("clsDbSalesShift.Fill: Error retrieving " & _
                                           "data from table ""SalesShift"": " & ex.Message, _
                                           ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Transaction-bound version of FillLikeSort. It combines per-type LIKE or equality filtering
   ''' with the caller's order text, or with the (SELECT NULL) fallback when none is given.
   ''' </summary>
   Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, _
                                  ByVal strOrderBy As String, _
                                  ByVal scConnection As SqlConnection, _
                                  ByVal stTransaction As SqlTransaction, _
                                  ByVal ParamArray aspParams() As SqlParameter)

      Using objTraceObject As New TraceObject

         Try
            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim lst As New List(Of String)

            strSQL = "SELECT " & _
                     "[fldSalesShiftID], " & _
                     "[fldSalesShiftOpenDate], " & _
                     "[fldSalesShiftCloseDate], " & _
                     "[fldSalesShiftClosed], " & _
                     "[fldSalesShiftComputerName], " & _
                     "[fldSalesShiftNote], " & _
                     "[fldSalesShiftExported] " & _
                     "FROM [SalesShift]"

            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then _
                 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

               If TypeOf spParam.Value Is String Then
                  lst.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  lst.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next
            If lst.Count > 0 Then strSQL &= " WHERE " & Join(lst.ToArray, " AND ")
            strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                  sdaDataAdapter.Fill(dsDataSet, "SalesShift")
               End Using
            End Using

         Catch ex As System.Threading.ThreadAbortException
            objTraceObject.Exception(ex)
            Throw

         Catch ex As Exception
            objTraceObject.Exception(ex)
            Throw New ApplicationException("clsDbSalesShift.Fill: Error retrieving " & _
                                           "data from table ""SalesShift"": " & ex.Message, _
                                           ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Single-ID lookup inside the caller's transaction, so a shift changed earlier in that
   ''' transaction is read with its uncommitted values.
   ''' </summary>
   Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                          ByVal scConnection As SqlConnection, _
                          ByVal stTransaction As SqlTransaction, _
                          ByVal lngfldSalesShiftID As Long)

      Using objTraceObject As New TraceObject

         Try
            Dim strSQL As String = "SELECT " & _
                                   "[fldSalesShiftID], " & _
                                   "[fldSalesShiftOpenDate], " & _
                                   "[fldSalesShiftCloseDate], " & _
                                   "[fldSalesShiftClosed], " & _
                                   "[fldSalesShiftComputerName], " & _
                                   "[fldSalesShiftNote], " & _
                                   "[fldSalesShiftExported] " & _
                                   "FROM [SalesShift] " & _
                                   "WHERE [fldSalesShiftID] = @fldSalesShiftID"

            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               ' The key is bound as a BigInt parameter, as in the non-transactional single-ID
               ' Fill, so the ID value is not placed into the SQL text here.
               scmCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)

               Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                  sdaDataAdapter.Fill(dsDataSet, "SalesShift")
               End Using
            End Using

         Catch ex As System.Threading.ThreadAbortException
            objTraceObject.Exception(ex)
            Throw

         Catch ex As Exception
            objTraceObject.Exception(ex)
            Throw New ApplicationException("clsDbSalesShift.Fill: Error retrieving " & _
                                           "data from table ""SalesShift"": " & ex.Message, _
                                           ex)
         End Try
      End Using
   End Sub

#End Region

#Region "Delete"

   ''' <summary>
   ''' Deletes the shift with the given key on its own connection. It therefore runs in autocommit
   ''' mode and cannot join any transaction the caller has open. Deleting an ID that does not exist
   ''' affects zero rows and raises no error.
   ''' </summary>
   Friend Shared Sub Delete(ByVal lngfldSalesShiftID As Long)

      Using objTraceObject As New TraceObject

         Try
            Dim strSQL As String = "DELETE FROM [SalesShift] " & _
                                   "WHERE [fldSalesShiftID] = @fldSalesShiftID"

            ' The connection string comes from g_strConnectionString. A failure to open, such as
            ' an unreachable server, is caught below and wrapped like any other error.
            Using scConnection As New SqlConnection(g_strConnectionString)
               scConnection.Open()

               Using scmCommand As New SqlCommand(strSQL, scConnection)
                  scmCommand.CommandTimeout = 60
                  scmCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                  ' The affected-row count returned by ExecuteNonQuery is discarded, so callers
                  ' cannot tell whether a row was actually removed.
                  scmCommand.ExecuteNonQuery()
               End Using

               ' Close releases the connection straight after the delete. If an exception skips
               ' this line, End Using still disposes the connection, which also closes it.
               scConnection.Close()
            End Using

         Catch ex As System.Threading.ThreadAbortException
            objTraceObject.Exception(ex)
            Throw

         Catch ex As Exception
            ' Errors are rethrown as ApplicationException naming Delete. The original exception is
            ' kept as InnerException, so the underlying SqlException and its error number stay
            ' available.
            objTraceObject.Exception(ex)
            Throw New ApplicationException("clsDbSalesShift.Delete: Error deleting " & _
                                           "data from table ""SalesShift"": " & _
                                           ex.Message, _
                                           ex)
         End Try
      End Using
   End Sub

#End Region

End Class
