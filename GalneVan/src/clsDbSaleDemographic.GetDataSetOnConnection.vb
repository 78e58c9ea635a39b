' Reads the SaleDemographic table into typed tables, data sets and rows, and every method sends
' the same five-column SELECT over a connection the caller supplies. The overloads differ only in
' how they filter: by the SaleDemographicID key, by tests built from named SqlParameters, or not
' at all. The Sort variants then add an ORDER BY list, which CheckOrderByClause must accept before
' the query runs. Every method traces a caught exception first. It then rethrows a
' ThreadAbortException unchanged and wraps anything else in an ApplicationException that names the
' method and keeps the original as InnerException.
#Region " Imports "

Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

#End Region

Partial Public NotInheritable Class clsDbSaleDemographic

#Region " GetDataTable functions "

   ''' <summary>
   ''' Return a DataTable of data from SaleDemographic for the specified key.
   ''' </summary>
   Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal intSaleDemographicID As Integer) As clsDtSaleDemographic

      ' The trace object spans the whole call. Its Exception method receives every caught
      ' exception before the method rethrows, and the Using disposes it even when the method exits
      ' by an exception.
      Using ttTrace As New TraceObject

         Try
            ' Returns the five columns for one SaleDemographicID. A key with no matching row gives
            ' an empty table, not an error.
            Dim strSQL As String = _
               "SELECT " & _
               "[SaleDemographicID], " & _
               "[SaleID], " & _
               "[IsGroup], " & _
               "[Gender], " & _
               "[Age] " & _
               "FROM [SaleDemographic] " & _
               "WHERE [SaleDemographicID] = @SaleDemographicID"

            ' The command runs on the caller's connection. SqlDataAdapter.Fill opens that
            ' connection if it is closed and closes it again afterwards, but leaves an already
            ' open connection open.
            Using scCommand As New SqlCommand(strSQL, scConnection)
               ' Allows sixty seconds, twice the SqlCommand default of 30, before the query fails
               ' with a timeout, which lands in the general catch below.
               scCommand.CommandTimeout = 60
               ' AddWithValue infers SqlDbType.Int from the Integer argument, so the key travels
               ' as a typed parameter rather than as text inside the SQL.
               scCommand.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)

               Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                  Dim dtDataTable As New clsDtSaleDemographic
                  ' Fill loads the rows directly into the typed table, matching result columns to
                  ' that table's columns by name.
                  sdaDataAdapter.Fill(dtDataTable)
                  Return dtDataTable
               End Using
            End Using
         Catch ex As Threading.ThreadAbortException
            ' A thread abort is traced and rethrown as is, so the general handler below never
            ' turns it into an ApplicationException.
            ttTrace.Exception(ex)
            Throw

         Catch ex As Exception
            ttTrace.Exception(ex)
            ' Every other failure, including SQL errors and timeouts, is wrapped with the method
            ' and table name in the message. The original is kept as InnerException, so a caller
            ' that catches ApplicationException can still reach the SqlException.
            Throw New ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)

         End Try

      End Using

   End Function

   ''' <summary>
   ''' Return a DataTable of data from SaleDemographic for the specified key.
   ''' </summary>
   Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intSaleDemographicID As Integer) As clsDtSaleDemographic

      Using ttTrace As New TraceObject

         Try
            ' The ORDER BY text is concatenated into the SQL instead of being passed as a
            ' parameter, so it is checked before the statement is built. A rejected list throws an
            ' ApplicationException, and the general catch below wraps it again.
            CheckOrderByClause(strOrderBy)

            ' When strOrderBy is Nothing or empty, "(SELECT NULL)" becomes the ORDER BY
            ' expression. SQL Server refuses constant expressions in ORDER BY but accepts a
            ' subquery, so the statement stays valid without imposing any order. For example, "Age
            ' DESC" produces "... WHERE [SaleDemographicID] = @SaleDemographicID ORDER BY Age
            ' DESC".
            Dim strSQL As String = _
               "SELECT " & _
               "[SaleDemographicID], " & _
               "[SaleID], " & _
               "[IsGroup], " & _
               "[Gender], " & _
               "[Age] " & _
               "FROM [SaleDemographic] " & _
               "WHERE [SaleDemographicID] = @SaleDemographicID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               ' The key is still passed as a parameter. Only the ORDER BY list is part of the SQL
               ' text.
               scCommand.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)

               Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                  Dim dtDataTable As New clsDtSaleDemographic
                  sdaDataAdapter.Fill(dtDataTable)
                  Return dtDataTable
               End Using
            End Using
         Catch ex As Threading.ThreadAbortException
            ttTrace.Exception(ex)
            Throw

         Catch ex As Exception
            ttTrace.Exception(ex)
            ' The message names GetDataTable, the same text as the unsorted overload, so the
            ' message alone does not show which of the two failed.
            Throw New ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)

         End Try

      End Using

   End Function

#End Region

#Region " GetDataSet functions "

   ''' <summary>
   ''' Return a DataSet of data from SaleDemographic.
   ''' </summary>
   Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsSaleDemographic

      Using ttTrace As New TraceObject

         Try
            ' There is no WHERE clause, so every row of the table is read into memory.
            Dim strSQL As String = _
               "SELECT " & _
               "[SaleDemographicID], " & _
               "[SaleID], " & _
               "[IsGroup], " & _
               "[Gender], " & _
               "[Age] " & _
               "FROM [SaleDemographic]"

            Using scCommand As New SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60

               Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                  Dim dsDataSet As New clsDsSaleDemographic
                  ' The default table mapping sends the rows to the data set table named
                  ' "SaleDemographic". If the typed data set had no table of that name, Fill would
                  ' create one.
                  sdaDataAdapter.Fill(dsDataSet, "SaleDemographic")
                  Return dsDataSet
               End Using
            End Using
         Catch ex As Threading.ThreadAbortException
            ttTrace.Exception(ex)
            Throw

         Catch ex As Exception
            ttTrace.Exception(ex)
            Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)

         End Try

      End Using

   End Function

   ''' <summary>
   ''' Return a DataSet of data from SaleDemographic.
   ''' </summary>
   Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsSaleDemographic

      Using ttTrace As New TraceObject

         Try
            ' Nothing skips the pattern test inside CheckOrderByClause and then falls through to
            ' "(SELECT NULL)" below.
            CheckOrderByClause(strOrderBy)

            ' The whole table is sorted. With no list given, the rows arrive in whatever order the
            ' server returns them.
            Dim strSQL As String = _
               "SELECT " & _
               "[SaleDemographicID], " & _
               "[SaleID], " & _
               "[IsGroup], " & _
               "[Gender], " & _
               "[Age] " & _
               "FROM [SaleDemographic] " & _
               "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60

               Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                  Dim dsDataSet As New clsDsSaleDemographic
                  sdaDataAdapter.Fill(dsDataSet, "SaleDemographic")
                  Return dsDataSet
               End Using
            End Using
         Catch ex As Threading.ThreadAbortException
            ttTrace.Exception(ex)
            Throw

         Catch ex As Exception
            ttTrace.Exception(ex)
            ' The message text matches that of the unsorted GetDataSet.
            Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)

         End Try

      End Using

   End Function

   ''' <summary>
   ''' Return a DataSet of data from SaleDemographic.
   ''' </summary>
   Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleDemographic

      Using ttTrace As New TraceObject

         Try
            Dim strSQL As String
            Dim spParam As SqlParameter

            ' Collects one test per parameter, in the order the caller passed them.
            Dim asWhere As New List(Of String)

            strSQL = _
               "SELECT " & _
               "[SaleDemographicID], " & _
               "[SaleID], " & _
               "[IsGroup], " & _
               "[Gender], " & _
               "[Age] " & _
               "FROM [SaleDemographic]"

            ' Create the WHERE clause
            For Each spParam In aspParams
               ' Each parameter name also serves as the column name, so it must begin with the "@"
               ' that SQL Server requires. A missing "@" throws before any SQL runs, and the
               ' general catch wraps that exception.
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Trim removes "@" from both ends of the name to form the column, so "@SaleID"
               ' yields "[SaleID] = @SaleID". A parameter whose Value is DBNull still produces
               ' "=", which under the default ANSI_NULLS setting matches no NULL column.
               asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next

            ' Add the WHERE clause to the SQL
            If asWhere.Count > 0 Then
               ' Tests are joined with AND, so a row must satisfy all of them. For example,
               ' @SaleID = 5 and @IsGroup = True give "WHERE [SaleID] = @SaleID AND [IsGroup] =
               ' @IsGroup". An empty ParamArray skips the WHERE and returns the whole table.
               strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               ' The caller's own SqlParameter objects go into this command.
               ' SqlParameterCollection rejects, with ArgumentException, any parameter already
               ' held by another command's collection.
               scCommand.Parameters.AddRange(aspParams)

               Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                  Dim dsDataSet As New clsDsSaleDemographic
                  ' A data set table holds every matching row, whatever the number.
                  sdaDataAdapter.Fill(dsDataSet, "SaleDemographic")
                  Return dsDataSet
               End Using
            End Using

         Catch ex As Threading.ThreadAbortException
            ttTrace.Exception(ex)
            Throw

         Catch ex As Exception
            ttTrace.Exception(ex)
            Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)

         End Try

      End Using

   End Function

   ''' <summary>
   ''' Return a DataSet of data from SaleDemographic.
   ''' </summary>
   Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleDemographic

      Using ttTrace As New TraceObject

         Try
            Dim strSQL As String
            Dim spParam As SqlParameter

            Dim asWhere As New List(Of String)

            strSQL = _
               "SELECT " & _
               "[SaleDemographicID], " & _
               "[SaleID], " & _
               "[IsGroup], " & _
               "[Gender], " & _
               "[Age] " & _
               "FROM [SaleDemographic]"

            ' Create the WHERE clause
            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Builds the same equality test as the unsorted overload, one per parameter.
               asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next

            ' Add the WHERE clause to the SQL
            If asWhere.Count > 0 Then
               strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")
            End If

            ' The ORDER BY list is checked only after the WHERE clause is built, but still before
            ' the command exists, so a rejected list never reaches the server.
            CheckOrderByClause(strOrderBy)
            ' For example, parameter @SaleID with order "Age" gives "... WHERE [SaleID] = @SaleID
            ' ORDER BY Age". With no parameters and no order, the query ends "FROM
            ' [SaleDemographic] ORDER BY (SELECT NULL)".
            strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddRange(aspParams)

               Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                  Dim dsDataSet As New clsDsSaleDemographic
                  sdaDataAdapter.Fill(dsDataSet, "SaleDemographic")
                  Return dsDataSet
               End Using
            End Using

         Catch ex As Threading.ThreadAbortException
            ttTrace.Exception(ex)
            Throw

         Catch ex As Exception
            ttTrace.Exception(ex)
            ' Errors from the parameter-name check, the ORDER BY check and the query itself all
            ' end up wrapped here.
            Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)

         End Try

      End Using

   End Function

   ''' <summary>
   ''' Return a DataSet of data from SaleDemographic.
   ''' </summary>
   Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleDemographic

      Using ttTrace As New TraceObject

         Try
            Dim strSQL As String
            Dim spParam As SqlParameter

            Dim asWhere As New List(Of String)

            strSQL = _
               "SELECT " & _
               "[SaleDemographicID], " & _
               "[SaleID], " & _
               "[IsGroup], " & _
               "[Gender], " & _
               "[Age] " & _
               "FROM [SaleDemographic]"

            ' Create the WHERE clause
            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' The operator is chosen per parameter. A String value gives LIKE, so the caller
               ' supplies any wildcards; for example, Gender "F%" matches values that begin with
               ' F. Any other type, including Nothing and DBNull, gives an equality test.
               If TypeOf spParam.Value Is String Then
                  ' A string with no wildcards behaves like equality, except that LIKE still
                  ' treats "%", "_" and "[" in the value as pattern characters.
                  asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next

            ' Add the WHERE clause to the SQL
            If asWhere.Count > 0 Then
               ' LIKE and equality tests are mixed under one AND. For example, Gender "M%" and
               ' IsGroup False give "WHERE [Gender] LIKE @Gender AND [IsGroup] = @IsGroup".
               strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddRange(aspParams)

               Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                  Dim dsDataSet As New clsDsSaleDemographic
                  sdaDataAdapter.Fill(dsDataSet, "SaleDemographic")
                  Return dsDataSet
               End Using
            End Using

         Catch ex As Threading.ThreadAbortException
            ttTrace.Exception(ex)
            Throw

         Catch ex As Exception
            ttTrace.Exception(ex)
            ' The message text matches that of GetDataSet, even though this method uses LIKE
            ' filtering.
            Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)

         End Try

      End Using

   End Function

   ''' <summary>
   ''' Return a DataSet of data from SaleDemographic.
   ''' </summary>
   Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleDemographic

      Using ttTrace As New TraceObject

         Try
            Dim strSQL As String
            Dim spParam As SqlParameter

            Dim asWhere As New List(Of String)

            strSQL = _
               "SELECT " & _
               "[SaleDemographicID], " & _
               "[SaleID], " & _
               "[IsGroup], " & _
               "[Gender], " & _
               "[Age] " & _
               "FROM [SaleDemographic]"

            ' Create the WHERE clause
            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Uses the same per-parameter choice between LIKE for strings and equality for
               ' everything else as GetDataSetLike.
               If TypeOf spParam.Value Is String Then
                  asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next

            ' Add the WHERE clause to the SQL
            If asWhere.Count > 0 Then
               strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")
            End If

            ' Sorting applies after the LIKE and equality filters, with "(SELECT NULL)" when no
            ' list is given.
            CheckOrderByClause(strOrderBy)
            strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddRange(aspParams)

               Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                  Dim dsDataSet As New clsDsSaleDemographic
                  sdaDataAdapter.Fill(dsDataSet, "SaleDemographic")
                  Return dsDataSet
               End Using
            End Using

         Catch ex As Threading.ThreadAbortException
            ttTrace.Exception(ex)
            Throw

         Catch ex As Exception
            ttTrace.Exception(ex)
            Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)

         End Try

      End Using

   End Function

   ''' <summary>
   ''' Return a DataSet of data from SaleDemographic for the specified key.
   ''' </summary>
   Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal intSaleDemographicID As Integer) As clsDsSaleDemographic

      Using ttTrace As New TraceObject

         Try
            ' Runs the same keyed query as GetDataTable, but returns a data set whose
            ' "SaleDemographic" table holds the result.
            Dim strSQL As String = _
               "SELECT " & _
               "[SaleDemographicID], " & _
               "[SaleID], " & _
               "[IsGroup], " & _
               "[Gender], " & _
               "[Age] " & _
               "FROM [SaleDemographic] " & _
               "WHERE [SaleDemographicID] = @SaleDemographicID"

            Using scCommand As New SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)

               Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                  Dim dsDataSet As New clsDsSaleDemographic
                  ' A missing key leaves the "SaleDemographic" table of the returned data set
                  ' empty.
                  sdaDataAdapter.Fill(dsDataSet, "SaleDemographic")
                  Return dsDataSet
               End Using
            End Using
         Catch ex As Threading.ThreadAbortException
            ttTrace.Exception(ex)
            Throw

         Catch ex As Exception
            ttTrace.Exception(ex)
            Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)

         End Try

      End Using

   End Function

   ''' <summary>
   ''' Return a DataSet of data from SaleDemographic for the specified key.
   ''' </summary>
   Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intSaleDemographicID As Integer) As clsDsSaleDemographic

      Using ttTrace As New TraceObject

         Try
            ' Nothing or an empty list leaves the keyed result unordered.
            CheckOrderByClause(strOrderBy)

            Dim strSQL As String = _
               "SELECT " & _
               "[SaleDemographicID], " & _
               "[SaleID], " & _
               "[IsGroup], " & _
               "[Gender], " & _
               "[Age] " & _
               "FROM [SaleDemographic] " & _
               "WHERE [SaleDemographicID] = @SaleDemographicID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)

               Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                  Dim dsDataSet As New clsDsSaleDemographic
                  sdaDataAdapter.Fill(dsDataSet, "SaleDemographic")
                  Return dsDataSet
               End Using
            End Using
         Catch ex As Threading.ThreadAbortException
            ttTrace.Exception(ex)
            Throw

         Catch ex As Exception
            ttTrace.Exception(ex)
            Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)

         End Try

      End Using

   End Function

   ''' <summary>
   ''' Return a DataSet of data from SaleDemographic for the specified key.
   ''' </summary>
   Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal intSaleDemographicID As Integer) As clsDsSaleDemographic

      Using ttTrace As New TraceObject

         Try
            ' Runs the same query as the keyed GetDataSet. Only the wrapped error message differs,
            ' naming GetRecord.
            Dim strSQL As String = _
               "SELECT " & _
               "[SaleDemographicID], " & _
               "[SaleID], " & _
               "[IsGroup], " & _
               "[Gender], " & _
               "[Age] " & _
               "FROM [SaleDemographic] " & _
               "WHERE [SaleDemographicID] = @SaleDemographicID"

            Using scCommand As New SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)

               Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                  Dim dsDataSet As New clsDsSaleDemographic
                  ' A missing key gives an empty table, not an exception.
                  sdaDataAdapter.Fill(dsDataSet, "SaleDemographic")
                  Return dsDataSet
               End Using
            End Using
         Catch ex As Threading.ThreadAbortException
            ttTrace.Exception(ex)
            Throw

         Catch ex As Exception
            ttTrace.Exception(ex)
            Throw New ApplicationException("clsDbSaleDemographic.GetRecord: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)

         End Try

      End Using

   End Function

   ''' <summary>
   ''' Return a DataSet of data from SaleDemographic for the specified key.
   ''' </summary>
   Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleDemographic

      Using ttTrace As New TraceObject

         Try
            Dim strSQL As String
            Dim spParam As SqlParameter

            Dim asWhere As New List(Of String)

            strSQL = _
               "SELECT " & _
               "[SaleDemographicID], " & _
               "[SaleID], " & _
               "[IsGroup], " & _
               "[Gender], " & _
               "[Age] " & _
               "FROM [SaleDemographic]"

            ' Create the WHERE clause
            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Builds the same equality tests as GetDataSet. Every matching row is returned, not
               ' only one.
               asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next

            ' Add the WHERE clause to the SQL
            If asWhere.Count > 0 Then
               strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddRange(aspParams)

               Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                  Dim dsDataSet As New clsDsSaleDemographic
                  sdaDataAdapter.Fill(dsDataSet, "SaleDemographic")
                  Return dsDataSet
               End Using
            End Using
         Catch ex As Threading.ThreadAbortException
            ttTrace.Exception(ex)
            Throw

         Catch ex As Exception
            ttTrace.Exception(ex)
            ' A parameter name without "@" is also reported through this wrapped exception.
            Throw New ApplicationException("clsDbSaleDemographic.GetRecord: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)

         End Try

      End Using

   End Function

   ''' <summary>
   ''' Return a DataSet of data from SaleDemographic for the specified key.
   ''' </summary>
   Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleDemographic

      Using ttTrace As New TraceObject

         Try
            Dim strSQL As String
            Dim spParam As SqlParameter

            Dim asWhere As New List(Of String)

            strSQL = _
               "SELECT " & _
               "[SaleDemographicID], " & _
               "[SaleID], " & _
               "[IsGroup], " & _
               "[Gender], " & _
               "[Age] " & _
               "FROM [SaleDemographic]"

            ' Create the WHERE clause
            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Chooses between LIKE for String values and equality for other types, as in
               ' GetDataSetLike.
               If TypeOf spParam.Value Is String Then
                  asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next

            ' Add the WHERE clause to the SQL
            If asWhere.Count > 0 Then
               strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddRange(aspParams)

               Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                  Dim dsDataSet As New clsDsSaleDemographic
                  ' Every row that satisfies the LIKE and equality tests is returned in the data
                  ' set.
                  sdaDataAdapter.Fill(dsDataSet, "SaleDemographic")
                  Return dsDataSet
               End Using
            End Using
         Catch ex As Threading.ThreadAbortException
            ttTrace.Exception(ex)
            Throw

         Catch ex As Exception
            ttTrace.Exception(ex)
            Throw New ApplicationException("clsDbSaleDemographic.GetRecord: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)

         End Try

      End Using

   End Function

#End Region

#Region " GetDataRow functions "

   ''' <summary>
   ''' Return the first DataRow of data from SaleDemographic.
   ''' </summary>
   Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbSaleDemographic.clsDrSaleDemographic

      Using ttTrace As New TraceObject

         ' Starts as Nothing and is set only when the query returns at least one row, so an empty
         ' table returns Nothing rather than throwing.
         Dim drDataRow As clsDbSaleDemographic.clsDrSaleDemographic = Nothing

         Try
            Dim strSQL As String = _
               "SELECT " & _
               "[SaleDemographicID], " & _
               "[SaleID], " & _
               "[IsGroup], " & _
               "[Gender], " & _
               "[Age] " & _
               "FROM [SaleDemographic]"

            ' The transaction goes to the command because SqlClient refuses to run a command on a
            ' connection with a pending local transaction unless the command is enlisted in it.
            ' Nothing is accepted when no transaction is open.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60

               Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                  Using dtDataTable As New clsDbSaleDemographic.clsDtSaleDemographic
                     sdaDataAdapter.Fill(dtDataTable)

                     ' The query has no ORDER BY, so the "first" row is whichever the server
                     ' returns first. All rows are still read into the table before only Rows(0)
                     ' is kept.
                     If dtDataTable.Rows.Count > 0 Then
                        ' The CType relies on the typed table building its rows as
                        ' clsDrSaleDemographic. Otherwise it throws InvalidCastException, which
                        ' the catch below wraps.
                        drDataRow = CType(dtDataTable.Rows(0), clsDbSaleDemographic.clsDrSaleDemographic)
                     End If
                  End Using
               End Using
            End Using
         Catch ex As Threading.ThreadAbortException
            ttTrace.Exception(ex)
            Throw
         Catch ex As Exception
            ttTrace.Exception(ex)
            Throw New ApplicationException("clsDbSaleDemographic.GetDataRow: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
         End Try

         ' The return sits outside the Try, after the Using blocks have disposed the adapter and
         ' the table, so an empty result reaches it with drDataRow still Nothing.
         Return drDataRow
      End Using

   End Function

   ''' <summary>
   ''' Return the first DataRow of data from SaleDemographic.
   ''' </summary>
   Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbSaleDemographic.clsDrSaleDemographic

      Using ttTrace As New TraceObject

         Dim drDataRow As clsDbSaleDemographic.clsDrSaleDemographic = Nothing

         Try
            Dim strSQL As String
            Dim spParam As SqlParameter

            Dim asWhere As New List(Of String)

            strSQL = _
               "SELECT " & _
               "[SaleDemographicID], " & _
               "[SaleID], " & _
               "[IsGroup], " & _
               "[Gender], " & _
               "[Age] " & _
               "FROM [SaleDemographic]"

            ' Create the WHERE clause
            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Builds the same "[name] = @name" tests as GetDataSet, but the query runs inside
               ' the caller's transaction.
               asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next

            ' Add the WHERE clause to the SQL
            If asWhere.Count > 0 Then
               strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")
            End If

            ' The transaction may be Nothing when the connection has no pending local transaction.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddRange(aspParams)

               Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                  Using dtDataTable As New clsDbSaleDemographic.clsDtSaleDemographic
                     sdaDataAdapter.Fill(dtDataTable)

                     If dtDataTable.Rows.Count > 0 Then
                        ' Returns only the first matching row, in whatever order the server
                        ' returns rows. Parameters that match nothing give Nothing.
                        drDataRow = CType(dtDataTable.Rows(0), clsDbSaleDemographic.clsDrSaleDemographic)
                     End If
                  End Using
               End Using
            End Using
         Catch ex As Threading.ThreadAbortException
            ttTrace.Exception(ex)
            Throw
         Catch ex As Exception
            ttTrace.Exception(ex)
            ' Failures from the parameter-name check are wrapped here as well, with the GetDataRow
            ' prefix.
            Throw New ApplicationException("clsDbSaleDemographic.GetDataRow: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
         End Try

         Return drDataRow
      End Using

   End Function

#End Region

#Region " ORDER BY check "

   ''' <summary>
   ''' Check that an ORDER BY list holds only column names, separators and sort directions.
   ''' </summary>
   Private Shared Sub CheckOrderByClause(ByVal strOrderBy As String)
      ' Nothing passes unchecked and leads the callers to "(SELECT NULL)". Any other string,
      ' including an empty one, must match the shared g_strOrderByListPattern before it can be
      ' concatenated into SQL.
      If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
         ' The exception carries the rejected text. Every caller in this class catches it and
         ' wraps it again in its own ApplicationException.
         Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
      End If
   End Sub

#End Region

End Class
