Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductLocation
   ''' <summary>
   ''' Fill a '<see cref="DataSet"/>' with records from table 'ProductLocation'
   ''' </summary>
   ''' <param name="dsDataSet">The '<see cref="DataSet"/>' to fill</param>
   ''' <param name="scConnection">The <see cref="SqlConnection"/> to execute the fill</param>
   ''' <param name="aspParams">The search criteria to fill records with</param>
   ''' <exception cref="ApplicationException">Thrown when an error occurs setting up or filling records from the 'ProductLocation' table</exception>
   Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
      ' Loads rows filtered by the given parameters, matching strings with LIKE and all other
      ' values with "=". No transaction is set on the command, so scConnection must have none
      ' pending.
      Using toTrace = New TraceObject()
         Try
            Dim strSQL As String
            Dim aryWHERE As New List(Of String)
            Dim spParam As SqlParameter

            strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  ' This is thrown inside the Try, so the general handler below wraps it again.
                  ' The caller sees an ApplicationException with the method prefix, and this text
                  ' is in the inner exception. No SQL has run yet when this fires.
                  Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Only String values get LIKE. Numbers, Booleans, Nothing and DBNull all fall
               ' through to "=".
               If TypeOf spParam.Value Is String Then
                  ' The parameter name minus its '@' is used as the column name. For example,
                  ' "@fldProductLocationDescription" with value "Shelf%" gives
                  ' "[fldProductLocationDescription] LIKE @fldProductLocationDescription". Trim
                  ' strips '@' from both ends, so "@@x@" becomes "x". Any % or _ wildcards must be
                  ' in the value itself.
                  aryWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
               Else
                  aryWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
               End If
            Next
            ' Each parameter adds one condition and all are joined with AND. With no parameters no
            ' WHERE is added and every row is returned.
            If aryWHERE.Count > 0 Then strSQL &= " WHERE " & Join(aryWHERE.ToArray, " AND ")

            Using scmCommand As New SqlCommand(strSQL, scConnection)
               ' 60 seconds, twice the 30-second SqlCommand default.
               scmCommand.CommandTimeout = 60
               ' A SqlParameter can belong to only one parameter collection, and disposing the
               ' command does not release it. Callers must pass new parameter objects on every
               ' call.
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  ' Fill opens a closed connection and closes it again, but leaves an open one
                  ' open. Rows go into the "ProductLocation" table of the DataSet, which is
                  ' created if absent. An existing table keeps its rows, so repeated fills into a
                  ' table with no primary key give duplicate rows.
                  sdaAdapter.Fill(dsDataSet, "ProductLocation")
               End Using
            End Using
            Return
         Catch ex2 As System.Threading.ThreadAbortException
            ' Caught ahead of the general handler so the abort propagates unwrapped instead of
            ' becoming an ApplicationException.
            toTrace.Exception(ex2)
            'do not treat ThreadAbortException as a real exception
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            ' Every fill overload uses the "clsDbProductLocation.Fill" prefix. The original
            ' exception is kept as InnerException, and its message is appended.
            Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Fill a '<see cref="DataSet" />' with records from table 'ProductLocation'
   ''' </summary>
   ''' <param name="dsDataSet">The '<see cref="DataSet" />' to fill</param>
   ''' <param name="strOrderBy">The Column name to sort by</param>
   ''' <param name="scConnection">The <see cref="SqlConnection"/> to execute the fill</param>
   ''' <param name="aspParams">The search criteria to fill records with</param>
   ''' <exception cref="ApplicationException">Thrown when an error occurs setting up or filling records from the 'ProductLocation' table</exception>
   Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
      ' Same filtering as FillLike, then sorted by strOrderBy. No transaction is set on the
      ' command.
      Using toTrace = New TraceObject()
         Try
            Dim strSQL As String
            Dim aryWHERE As New List(Of String)
            Dim spParam As SqlParameter

            strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               If TypeOf spParam.Value Is String Then
                  aryWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
               Else
                  aryWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
               End If
            Next
            If aryWHERE.Count > 0 Then strSQL &= " WHERE " & Join(aryWHERE.ToArray, " AND ")

            ' This must come after the WHERE clause, because SQL requires ORDER BY to follow it.
            ' strOrderBy is inserted as written and must be valid ORDER BY text, such as
            ' "[fldProductLocationDescription] DESC".
            strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scmCommand As New SqlCommand(strSQL, scConnection)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  sdaAdapter.Fill(dsDataSet, "ProductLocation")
               End Using
            End Using
            Return
         Catch ex2 As System.Threading.ThreadAbortException
            toTrace.Exception(ex2)
            'do not treat ThreadAbortException as a real exception
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Fill a '<see cref="DataSet"/>' with records from table 'ProductLocation' matching the primary key
   ''' </summary>
   ''' <param name="dsDataSet">The '<see cref="DataSet"/>' to fill</param>
   ''' <param name="scConnection">The <see cref="SqlConnection"/> to execute the fill</param>
   ''' <param name="lngfldProductLocationID">The fldProductLocationID to match in the filter</param>
   ''' <exception cref="ApplicationException">Thrown when an error occurs setting up or filling records from the 'ProductLocation' table</exception>
   Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, lngfldProductLocationID As Int64)
      ' Matches a single ID. An ID with no row adds no rows, though Fill still creates the
      ' ProductLocation table if it is absent.
      Using toTrace = New TraceObject()
         Try
            Dim strSQL As String

            strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID"

            Using scmCommand As New SqlCommand(strSQL, scConnection)
               scmCommand.CommandTimeout = 60
               ' AddWithValue with an Int64 sends a bigint parameter.
               scmCommand.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)

               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  sdaAdapter.Fill(dsDataSet, "ProductLocation")
               End Using
            End Using
            Return
         Catch ex2 As System.Threading.ThreadAbortException
            toTrace.Exception(ex2)
            'do not treat ThreadAbortException as a real exception
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Fill a '<see cref="DataSet" />' with records from table 'ProductLocation' matching the primary key
   ''' </summary>
   ''' <param name="dsDataSet">The '<see cref="DataSet" />' to fill</param>
   ''' <param name="strOrderBy">Column name to order the records by. This must be a string that would normally follow the ORDER BY keyword in a SELECT statement.</param>
   ''' <param name="scConnection">The <see cref="SqlConnection"/> to execute the fill</param>
   ''' <param name="lngfldProductLocationID">The fldProductLocationID to match in the filter</param>
   ''' <exception cref="ApplicationException">Thrown when an error occurs setting up or filling records from the 'ProductLocation' table</exception>
   Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, lngfldProductLocationID As Int64)
      Using toTrace = New TraceObject()
         Try
            Dim strSQL As String

            ' The ID filter comes before the sort text, which is inserted as written.
            strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scmCommand As New SqlCommand(strSQL, scConnection)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)

               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  sdaAdapter.Fill(dsDataSet, "ProductLocation")
               End Using
            End Using
            Return
         Catch ex2 As System.Threading.ThreadAbortException
            toTrace.Exception(ex2)
            'do not treat ThreadAbortException as a real exception
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Fill a '<see cref="DataSet" />' with records from table 'ProductLocation'
   ''' </summary>
   ''' <param name="dsDataSet">The '<see cref="DataSet" />' to fill</param>
   ''' <param name="scConnection">The <see cref="SqlConnection"/> to execute the fill</param>
   ''' <param name="stTransaction">The <see cref="SqlTransaction"/> to associate with the fill command</param>
   ''' <exception cref="ApplicationException">Thrown when an error occurs setting up or filling records from the 'ProductLocation' table</exception>
   Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction)
      ' Loads every row with no filter, inside the caller's transaction.
      Using toTrace = New TraceObject()
         Try
            Dim strSQL As String

            strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

            ' While a connection has a pending local transaction, SqlClient rejects any command
            ' whose Transaction is not set. stTransaction must belong to scConnection.
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60

               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  sdaAdapter.Fill(dsDataSet, "ProductLocation")
               End Using
            End Using
            Return
         Catch ex2 As System.Threading.ThreadAbortException
            toTrace.Exception(ex2)
            'do not treat ThreadAbortException as a real exception
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Fill a '<see cref="DataSet" />' with records from table 'ProductLocation'
   ''' </summary>
   ''' <param name="dsDataSet">The '<see cref="DataSet" />' to fill</param>
   ''' <param name="strOrderBy">Column name to order the records by. This must be a string that would normally follow the ORDER BY keyword in a SELECT statement.</param>
   ''' <param name="scConnection">The <see cref="SqlConnection"/> to execute the fill</param>
   ''' <param name="stTransaction">The <see cref="SqlTransaction"/> to associate with the fill command</param>
   ''' <exception cref="ApplicationException">Thrown when an error occurs setting up or filling records from the 'ProductLocation' table</exception>
   Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction)
      Using toTrace = New TraceObject()
         Try
            Dim strSQL As String

            ' Loads every row, sorted by strOrderBy as written, inside the caller's transaction.
            strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60

               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  sdaAdapter.Fill(dsDataSet, "ProductLocation")
               End Using
            End Using
            Return
         Catch ex2 As System.Threading.ThreadAbortException
            toTrace.Exception(ex2)
            'do not treat ThreadAbortException as a real exception
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Fill a '<see cref="DataSet"/>' with records from table 'ProductLocation'
   ''' </summary>
   ''' <param name="dsDataSet">The '<see cref="DataSet"/>' to fill</param>
   ''' <param name="scConnection">The <see cref="SqlConnection"/> to execute the fill</param>
   ''' <param name="stTransaction">The <see cref="SqlTransaction"/> to associate with the fill command</param>
   ''' <param name="aspParams">The search criteria to fill records with</param>
   ''' <exception cref="ApplicationException">Thrown when an error occurs setting up or filling records from the 'ProductLocation' table</exception>
   Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter())
      ' Exact-match filter inside the caller's transaction. With no parameters every row is
      ' loaded.
      Using toTrace = New TraceObject()
         Try
            Dim strSQL As String
            Dim aryWHERE As New List(Of String)
            Dim spParam As SqlParameter

            strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Exact match for every value type, strings included. The FillLike overloads are
               ' the ones that use LIKE for strings.
               aryWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
            Next
            If aryWHERE.Count > 0 Then strSQL &= " WHERE " & Join(aryWHERE.ToArray, " AND ")

            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  sdaAdapter.Fill(dsDataSet, "ProductLocation")
               End Using
            End Using
            Return
         Catch ex2 As System.Threading.ThreadAbortException
            toTrace.Exception(ex2)
            'do not treat ThreadAbortException as a real exception
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Fill a '<see cref="DataSet" />' with records from table 'ProductLocation'
   ''' </summary>
   ''' <param name="dsDataSet">The '<see cref="DataSet" />' to fill</param>
   ''' <param name="strOrderBy">Column name to order the records by. This must be a string that would normally follow the ORDER BY keyword in a SELECT statement.</param>
   ''' <param name="scConnection">The <see cref="SqlConnection"/> to execute the fill</param>
   ''' <param name="stTransaction">The <see cref="SqlTransaction"/> to associate with the fill command</param>
   ''' <param name="aspParams">The search criteria to fill records with</param>
   ''' <exception cref="ApplicationException">Thrown when an error occurs setting up or filling records from the 'ProductLocation' table</exception>
   Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter())
      ' Exact-match filter plus sort inside the caller's transaction. The WHERE clause is built
      ' before ORDER BY is appended.
      Using toTrace = New TraceObject()
         Try
            Dim strSQL As String
            Dim aryWHERE As New List(Of String)
            Dim spParam As SqlParameter

            strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Exact match for every value type, strings included, unlike FillLikeSort.
               aryWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
            Next
            If aryWHERE.Count > 0 Then strSQL &= " WHERE " & Join(aryWHERE.ToArray, " AND ")

            strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  sdaAdapter.Fill(dsDataSet, "ProductLocation")
               End Using
            End Using
            Return
         Catch ex2 As System.Threading.ThreadAbortException
            toTrace.Exception(ex2)
            'do not treat ThreadAbortException as a real exception
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Fill a '<see cref="DataSet"/>' with records from table 'ProductLocation'
   ''' </summary>
   ''' <param name="dsDataSet">The '<see cref="DataSet"/>' to fill</param>
   ''' <param name="scConnection">The <see cref="SqlConnection"/> to execute the fill</param>
   ''' <param name="stTransaction">The <see cref="SqlTransaction"/> to associate with the fill command</param>
   ''' <param name="aspParams">The search criteria to fill records with</param>
   ''' <exception cref="ApplicationException">Thrown when an error occurs setting up or filling records from the 'ProductLocation' table</exception>
   Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter())
      ' Same LIKE-for-strings rule as the FillLike overload without a transaction, but the command
      ' is tied to stTransaction.
      Using toTrace = New TraceObject()
         Try
            Dim strSQL As String
            Dim aryWHERE As New List(Of String)
            Dim spParam As SqlParameter

            strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               If TypeOf spParam.Value Is String Then
                  aryWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
               Else
                  aryWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
               End If
            Next
            If aryWHERE.Count > 0 Then strSQL &= " WHERE " & Join(aryWHERE.ToArray, " AND ")

            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  sdaAdapter.Fill(dsDataSet, "ProductLocation")
               End Using
            End Using
            Return
         Catch ex2 As System.Threading.ThreadAbortException
            toTrace.Exception(ex2)
            'do not treat ThreadAbortException as a real exception
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Fill a '<see cref="DataSet" />' with records from table 'ProductLocation'
   ''' </summary>
   ''' <param name="dsDataSet">The '<see cref="DataSet" />' to fill</param>
   ''' <param name="strOrderBy">Column name to order the records by. This must be a string that would normally follow the ORDER BY keyword in a SELECT statement.</param>
   ''' <param name="scConnection">The <see cref="SqlConnection"/> to execute the fill</param>
   ''' <param name="stTransaction">The <see cref="SqlTransaction"/> to associate with the fill command</param>
   ''' <param name="aspParams">The search criteria to fill records with</param>
   ''' <exception cref="ApplicationException">Thrown when an error occurs setting up or filling records from the 'ProductLocation' table</exception>
   Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter())
      ' LIKE-for-strings filter, then sort, inside the caller's transaction.
      Using toTrace = New TraceObject()
         Try
            Dim strSQL As String
            Dim aryWHERE As New List(Of String)
            Dim spParam As SqlParameter

            strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               If TypeOf spParam.Value Is String Then
                  aryWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
               Else
                  aryWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
               End If
            Next
            If aryWHERE.Count > 0 Then strSQL &= " WHERE " & Join(aryWHERE.ToArray, " AND ")

            strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  sdaAdapter.Fill(dsDataSet, "ProductLocation")
               End Using
            End Using
            Return
         Catch ex2 As System.Threading.ThreadAbortException
            toTrace.Exception(ex2)
            'do not treat ThreadAbortException as a real exception
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Fill a '<see cref="DataSet"/>' with records from table 'ProductLocation' matching the primary key
   ''' </summary>
   ''' <param name="dsDataSet">The '<see cref="DataSet"/>' to fill</param>
   ''' <param name="scConnection">The <see cref="SqlConnection"/> to execute the fill</param>
   ''' <param name="stTransaction">The <see cref="SqlTransaction"/> to associate with the fill command</param>
   ''' <param name="lngfldProductLocationID">The fldProductLocationID to match in the filter</param>
   ''' <exception cref="ApplicationException">Thrown when an error occurs setting up or filling records from the 'ProductLocation' table</exception>
   Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldProductLocationID As Int64)
      ' Single-ID lookup inside the caller's transaction, so rows changed but not yet committed in
      ' it are visible here.
      Using toTrace = New TraceObject()
         Try

            Dim strSQL As String

            strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID"

            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)

               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  sdaAdapter.Fill(dsDataSet, "ProductLocation")
               End Using
            End Using
            Return
         Catch ex2 As System.Threading.ThreadAbortException
            toTrace.Exception(ex2)
            'do not treat ThreadAbortException as a real exception
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Delete a record in table 'ProductLocation'
   ''' </summary>
   ''' <param name="lngfldProductLocationID">The fldProductLocationID to match in the filter</param>
   ''' <exception cref="ApplicationException">Thrown when an error occurs deleting a record from the 'ProductLocation' table</exception>
   Friend Shared Sub Delete(lngfldProductLocationID As Int64)
      ' Deletes by ID on a connection of its own. Callers holding an open transaction should use
      ' the overload that takes stTransaction.
      Using toTrace = New TraceObject()
         Try
            Dim strSQL As String

            strSQL = "DELETE FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID"
            ' This opens its own connection from modGlobals.g_strConnectionString, so the delete
            ' commits on its own and takes no part in any caller transaction.
            Using scnConnection As New SqlConnection(modGlobals.g_strConnectionString)
               scnConnection.Open()
               Using scmCommand As New SqlCommand(strSQL, scnConnection)
                  scmCommand.CommandTimeout = 60
                  scmCommand.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)
                  ' An ID with no row deletes nothing and raises no error. The affected-row count
                  ' is not checked.
                  scmCommand.ExecuteNonQuery()
               End Using
               scnConnection.Close()
            End Using
            Return
         Catch ex2 As System.Threading.ThreadAbortException
            toTrace.Exception(ex2)
            'do not treat ThreadAbortException as a real exception
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbProductLocation.Delete: Error deleting data from table ""ProductLocation"": " & ex.Message, ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Delete a record(s) in table 'ProductLocation'
   ''' </summary>
   ''' <param name="aspParams">The search criteria to delete records with</param>
   ''' <exception cref="ApplicationException">Thrown when an error occurs deleting records from the 'ProductLocation' table</exception>
   Friend Shared Sub Delete(ParamArray aspParams As SqlParameter())
      ' Deletes every row that matches all parameters by equality on a connection of its own.
      ' Strings also use "=", never LIKE.
      Using toTrace = New TraceObject()
         Try
            Dim strSQL As String
            Dim aryWHERE As New List(Of String)
            Dim spParam As SqlParameter

            strSQL = "DELETE FROM [ProductLocation]"
            Using scnConnection As New SqlConnection(modGlobals.g_strConnectionString)
               ' The connection is opened before the SQL is built, so a bad parameter name fails
               ' only after the connection exists.
               scnConnection.Open()

               For Each spParam In aspParams
                  ' The connection is already open when this check runs. A bad name still throws
                  ' before any command executes, and the Using closes the connection.
                  If Not spParam.ParameterName.StartsWith("@") Then
                     Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                  End If
                  aryWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
               Next
               ' With no parameters no WHERE is added, so every row in ProductLocation is deleted.
               If aryWHERE.Count > 0 Then strSQL &= " WHERE " & Join(aryWHERE.ToArray, " AND ")

               Using scmCommand As New SqlCommand(strSQL, scnConnection)
                  scmCommand.CommandTimeout = 60
                  scmCommand.Parameters.AddRange(aspParams)
                  scmCommand.ExecuteNonQuery()
               End Using
               scnConnection.Close()
            End Using
            Return
         Catch ex2 As System.Threading.ThreadAbortException
            toTrace.Exception(ex2)
            'do not treat ThreadAbortException as a real exception
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbProductLocation.Delete: Error deleting data from table ""ProductLocation"": " & ex.Message, ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Delete a record in table 'ProductLocation'
   ''' </summary>
   ''' <param name="scConnection">The <see cref="SqlConnection"/> to execute the delete</param>
   ''' <param name="lngfldProductLocationID">The fldProductLocationID to match in the filter</param>
   ''' <exception cref="ApplicationException">Thrown when an error occurs deleting a record from the 'ProductLocation' table</exception>
   Friend Shared Sub Delete(scConnection As SqlConnection, lngfldProductLocationID As Int64)
      ' Deletes by ID using the caller's connection. No transaction is set on the command.
      Using toTrace = New TraceObject()
         Try
            Dim strSQL As String

            strSQL = "DELETE FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID"
            Using scmCommand As New SqlCommand(strSQL, scConnection)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)
               ' ExecuteNonQuery needs scConnection already open; unlike Fill, it does not open
               ' it. If a transaction is pending on that connection, use the overload that takes
               ' stTransaction.
               scmCommand.ExecuteNonQuery()
            End Using
            Return
         Catch ex2 As System.Threading.ThreadAbortException
            toTrace.Exception(ex2)
            'do not treat ThreadAbortException as a real exception
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbProductLocation.Delete: Error deleting data from table ""ProductLocation"": " & ex.Message, ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Delete a record(s) in table 'ProductLocation'
   ''' </summary>
   ''' <param name="scConnection">The <see cref="SqlConnection"/> to execute the delete</param>
   ''' <param name="aspParams">The search criteria to delete records with</param>
   ''' <exception cref="ApplicationException">Thrown when an error occurs deleting records from the 'ProductLocation' table</exception>
   Friend Shared Sub Delete(scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
      ' Deletes by equality on every parameter, using the caller's connection and no transaction.
      Using toTrace = New TraceObject()
         Try
            Dim strSQL As String
            Dim aryWHERE As New List(Of String)
            Dim spParam As SqlParameter

            strSQL = "DELETE FROM [ProductLocation]"

            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               aryWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
            Next
            ' With no parameters no WHERE is added, so every row in ProductLocation is deleted.
            If aryWHERE.Count > 0 Then strSQL &= " WHERE " & Join(aryWHERE.ToArray, " AND ")

            Using scmCommand As New SqlCommand(strSQL, scConnection)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)
               ' scConnection must already be open, and must have no pending transaction, since
               ' this command carries none.
               scmCommand.ExecuteNonQuery()
            End Using
            Return
         Catch ex2 As System.Threading.ThreadAbortException
            toTrace.Exception(ex2)
            'do not treat ThreadAbortException as a real exception
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbProductLocation.Delete: Error deleting data from table ""ProductLocation"": " & ex.Message, ex)
         End Try
      End Using
   End Sub
   ''' <summary>
   ''' Delete a record in table 'ProductLocation'
   ''' </summary>
   ''' <param name="scConnection">The <see cref="SqlConnection"/> to execute the delete</param>
   ''' <param name="stTransaction">The <see cref="SqlTransaction"/> to associate with the delete command</param>
   ''' <param name="lngfldProductLocationID">The fldProductLocationID to match in the filter</param>
   ''' <exception cref="ApplicationException">Thrown when an error occurs deleting a record from the 'ProductLocation' table</exception>
   Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldProductLocationID As Int64)
      ' Deletes by ID inside the caller's transaction. The row is gone for other sessions only
      ' once that transaction commits.
      Using toTrace = New TraceObject()
         Try
            Dim strSQL As String

            strSQL = "DELETE FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID"
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)
               ' An ID with no row deletes nothing and raises no error.
               scmCommand.ExecuteNonQuery()
            End Using
            Return
         Catch ex2 As System.Threading.ThreadAbortException
            toTrace.Exception(ex2)
            'do not treat ThreadAbortException as a real exception
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbProductLocation.Delete: Error deleting data from table ""ProductLocation"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

End Class
