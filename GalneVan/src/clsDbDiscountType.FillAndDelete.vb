Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbDiscountType

   ''' <summary>
   ''' Loads every row into dsDataSet's "DiscountType" table, creating that table if absent; the
   ''' adapter opens a closed connection and closes it again, but a non-Nothing stTransaction must
   ''' belong to scConnection, which is then already open.
   ''' </summary>
   Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
      Using otrace As New modPerformance.TraceObject
         Try
            Dim strSQL As String
            strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               ' Sixty seconds; every command in this class uses the same timeout.
               scCommand.CommandTimeout = 60
               Using sdaAdapter As New SqlDataAdapter(scCommand)
                  ' Rows are appended to any already in the table; when that table has a primary
                  ' key, rows with a matching key are refreshed instead of duplicated.
                  sdaAdapter.Fill(dsDataSet, "DiscountType")
               End Using
            End Using
         Catch tex As Threading.ThreadAbortException
            ' Passed to the trace object and rethrown unchanged, so a thread abort is not
            ' disguised as the ApplicationException below.
            otrace.Exception(tex)
            Throw
         Catch ex As Exception
            otrace.Exception(ex)
            ' Any other failure, including SQL errors, surfaces as an ApplicationException whose
            ' message names the table and whose InnerException keeps the original.
            Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Same load as the first Fill but with an ORDER BY; with strOrderBy Nothing or empty, "ORDER BY
   ''' (SELECT NULL)" is sent, which SQL Server accepts as a constant ordering, so row order is then
   ''' whatever the server returns.
   ''' </summary>
   Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
      Using otrace As New modPerformance.TraceObject
         Try
            Dim strSQL As String
            ' strOrderBy is added as raw SQL text, so it must be a valid ORDER BY list.
            strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60
               Using sdaAdapter As New SqlDataAdapter(scCommand)
                  sdaAdapter.Fill(dsDataSet, "DiscountType")
               End Using
            End Using
         Catch tex As Threading.ThreadAbortException
            otrace.Exception(tex)
            Throw
         Catch ex As Exception
            otrace.Exception(ex)
            Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Loads only rows whose columns equal all the parameter values; each parameter name minus "@"
   ''' must be a real column. With no parameters no WHERE is added and every row is loaded, as in
   ''' the first Fill.
   ''' </summary>
   Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
      Using otrace As New modPerformance.TraceObject
         Try
            Dim strSQL As String
            Dim aspParameter As SqlParameter
            Dim arlstWhere As New List(Of String)

            strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

            For Each aspParameter In aspParams
               ' The name serves as both column name and placeholder, so a missing "@" is rejected
               ' before any SQL is built.
               If Not aspParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
               ' Trim removes "@" from both ends; parameters @fldDiscountTypeActive and
               ' @fldDiscountTypePercentage yield "[fldDiscountTypeActive] =
               ' @fldDiscountTypeActive AND [fldDiscountTypePercentage] =
               ' @fldDiscountTypePercentage" after the Join below.
               arlstWhere.Add("[" & aspParameter.ParameterName.Trim("@"c) & "] = " & aspParameter.ParameterName)
            Next

            ' WHERE is added only when there is at least one condition, since a WHERE with nothing
            ' after it is invalid SQL.
            If arlstWhere.Count > 0 Then strSQL &= " WHERE " & Join(arlstWhere.ToArray(), " AND ")

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60
               ' The caller's SqlParameter objects themselves are attached, and ADO.NET lets a
               ' parameter belong to only one command's collection, so each call needs fresh
               ' instances. A DBNull value is compared with "=", which under SQL Server's default
               ' ANSI_NULLS setting matches no row.
               scCommand.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scCommand)
                  sdaAdapter.Fill(dsDataSet, "DiscountType")
               End Using
            End Using
         Catch tex As Threading.ThreadAbortException
            otrace.Exception(tex)
            Throw
         Catch ex As Exception
            otrace.Exception(ex)
            Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Combines the equality filter of the parameter Fill with the ORDER BY of FillSort; parameters
   ''' are validated and turned into conditions exactly as there.
   ''' </summary>
   Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
      Using otrace As New modPerformance.TraceObject
         Try
            Dim strSQL As String
            Dim aspParameter As SqlParameter
            Dim arlstWhere As New List(Of String)

            strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

            For Each aspParameter In aspParams
               If Not aspParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
               arlstWhere.Add("[" & aspParameter.ParameterName.Trim("@"c) & "] = " & aspParameter.ParameterName)
            Next

            If arlstWhere.Count > 0 Then strSQL &= " WHERE " & Join(arlstWhere.ToArray(), " AND ")
            ' The ORDER BY has to come after the WHERE clause. strOrderBy is added as raw SQL
            ' text, so it must be a valid column list such as "[fldDiscountTypeDescription]
            ' DESC".
            strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scCommand)
                  sdaAdapter.Fill(dsDataSet, "DiscountType")
               End Using
            End Using
         Catch tex As Threading.ThreadAbortException
            otrace.Exception(tex)
            Throw
         Catch ex As Exception
            otrace.Exception(ex)
            Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

   Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
      Using otrace As New modPerformance.TraceObject
         Try
            Dim strSQL As String
            Dim aspParameter As SqlParameter
            Dim arlstWhere As New List(Of String)

            strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

            For Each aspParameter In aspParams
               If Not aspParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
               ' The branch depends on the runtime type of Value, not on its SqlDbType: numbers,
               ' Booleans, DBNull and Nothing all take the "=" branch.
               If TypeOf aspParameter.Value Is String Then
                  arlstWhere.Add("[" & aspParameter.ParameterName.Trim("@"c) & "] LIKE " & aspParameter.ParameterName)
               Else
                  arlstWhere.Add("[" & aspParameter.ParameterName.Trim("@"c) & "] = " & aspParameter.ParameterName)
               End If
            Next

            If arlstWhere.Count > 0 Then strSQL &= " WHERE " & Join(arlstWhere.ToArray(), " AND ")

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scCommand)
                  sdaAdapter.Fill(dsDataSet, "DiscountType")
               End Using
            End Using
         Catch tex As Threading.ThreadAbortException
            otrace.Exception(tex)
            Throw
         Catch ex As Exception
            otrace.Exception(ex)
            Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' FillLike's filter plus an ORDER BY appended after the WHERE; an empty or Nothing strOrderBy
   ''' again becomes "(SELECT NULL)", leaving the order unspecified.
   ''' </summary>
   Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
      Using otrace As New modPerformance.TraceObject
         Try
            Dim strSQL As String
            Dim aspParameter As SqlParameter
            Dim arlstWhere As New List(Of String)

            strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

            For Each aspParameter In aspParams
               If Not aspParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
               If TypeOf aspParameter.Value Is String Then
                  arlstWhere.Add("[" & aspParameter.ParameterName.Trim("@"c) & "] LIKE " & aspParameter.ParameterName)
               Else
                  arlstWhere.Add("[" & aspParameter.ParameterName.Trim("@"c) & "] = " & aspParameter.ParameterName)
               End If
            Next

            If arlstWhere.Count > 0 Then strSQL &= " WHERE " & Join(arlstWhere.ToArray(), " AND ")
            strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scCommand)
                  sdaAdapter.Fill(dsDataSet, "DiscountType")
               End Using
            End Using
         Catch tex As Threading.ThreadAbortException
            otrace.Exception(tex)
            Throw
         Catch ex As Exception
            otrace.Exception(ex)
            Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Loads the rows whose fldDiscountTypeID equals the given Long, so a missing ID adds no rows
   ''' and raises no error; AddWithValue infers SqlDbType.BigInt from the Long.
   ''' </summary>
   Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldDiscountTypeID As Long)
      Using otrace As New modPerformance.TraceObject
         Try
            Dim strSQL As String

            strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
               Using sdaAdapter As New SqlDataAdapter(scCommand)
                  sdaAdapter.Fill(dsDataSet, "DiscountType")
               End Using
            End Using
         Catch tex As Threading.ThreadAbortException
            otrace.Exception(tex)
            Throw
         Catch ex As Exception
            otrace.Exception(ex)
            Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Deletes by key on a new connection built from g_strConnectionString, outside any caller
   ''' transaction, so the delete commits as soon as ExecuteNonQuery returns and the caller cannot
   ''' roll it back.
   ''' </summary>
   Friend Shared Sub Delete(ByVal lngfldDiscountTypeID As Long)
      Using otrace As New modPerformance.TraceObject
         Try
            Dim strSQL As String
            strSQL = "DELETE FROM [DiscountType] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

            Using scConnection As New SqlConnection(g_strConnectionString)
               scConnection.Open()
               Using scCommand As New SqlCommand(strSQL, scConnection)
                  scCommand.CommandTimeout = 60

                  scCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

                  ' The affected-row count is discarded; deleting an ID that does not exist is not
                  ' treated as an error.
                  scCommand.ExecuteNonQuery()
               End Using
               ' Closing here and again through the Using disposal is harmless, because Close on a
               ' closed connection does nothing.
               scConnection.Close()
            End Using
         Catch tex As Threading.ThreadAbortException
            otrace.Exception(tex)
            Throw
         Catch ex As Exception
            otrace.Exception(ex)
            Throw New ApplicationException("clsDbDiscountType.Delete: Error deleting data from table ""DiscountType"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Deletes rows matching all parameters on its own connection. With no parameters no WHERE is
   ''' built, so the statement is "DELETE FROM [DiscountType]" and every row is removed.
   ''' </summary>
   Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
      Using otrace As New modPerformance.TraceObject
         Try
            Dim strSQL As String
            Dim aspParameter As SqlParameter
            Dim arlstWhere As New List(Of String)

            strSQL = "DELETE FROM [DiscountType]"

            Using scConnection As New SqlConnection(g_strConnectionString)
               scConnection.Open()
               For Each aspParameter In aspParams
                  ' A bad name throws after the connection is open; the Using block still closes
                  ' it.
                  If Not aspParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
                  arlstWhere.Add("[" & aspParameter.ParameterName.Trim("@"c) & "] = " & aspParameter.ParameterName)
               Next

               If arlstWhere.Count > 0 Then strSQL &= " WHERE " & Join(arlstWhere.ToArray(), " AND ")

               Using scCommand As New SqlCommand(strSQL, scConnection)
                  scCommand.CommandTimeout = 60
                  scCommand.Parameters.AddRange(aspParams)

                  scCommand.ExecuteNonQuery()
               End Using
               scConnection.Close()
            End Using
         Catch tex As Threading.ThreadAbortException
            otrace.Exception(tex)
            Throw
         Catch ex As Exception
            otrace.Exception(ex)
            Throw New ApplicationException("clsDbDiscountType.Delete: Error deleting data from table ""DiscountType"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Deletes by key on the caller's connection, which must already be open because ExecuteNonQuery
   ''' does not open it. No transaction is attached, so if the connection has an active local
   ''' transaction, SqlCommand throws InvalidOperationException.
   ''' </summary>
   Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal lngfldDiscountTypeID As Long)
      Using otrace As New modPerformance.TraceObject
         Try
            Dim strSQL As String
            strSQL = "DELETE FROM [DiscountType] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

            Using scCommand As New SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60

               scCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

               scCommand.ExecuteNonQuery()
            End Using
         Catch tex As Threading.ThreadAbortException
            otrace.Exception(tex)
            Throw
         Catch ex As Exception
            otrace.Exception(ex)
            Throw New ApplicationException("clsDbDiscountType.Delete: Error deleting data from table ""DiscountType"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Builds the same parameter DELETE as the self-connecting overload, but runs it on the caller's
   ''' open connection without a transaction; an empty parameter list again removes every row.
   ''' </summary>
   Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
      Using otrace As New modPerformance.TraceObject
         Try
            Dim strSQL As String
            Dim aspParameter As SqlParameter
            Dim arlstWhere As New List(Of String)

            strSQL = "DELETE FROM [DiscountType]"

            For Each aspParameter In aspParams
               If Not aspParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
               arlstWhere.Add("[" & aspParameter.ParameterName.Trim("@"c) & "] = " & aspParameter.ParameterName)
            Next

            If arlstWhere.Count > 0 Then strSQL &= " WHERE " & Join(arlstWhere.ToArray(), " AND ")

            Using scCommand As New SqlCommand(strSQL, scConnection)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddRange(aspParams)

               scCommand.ExecuteNonQuery()
            End Using
         Catch tex As Threading.ThreadAbortException
            otrace.Exception(tex)
            Throw
         Catch ex As Exception
            otrace.Exception(ex)
            Throw New ApplicationException("clsDbDiscountType.Delete: Error deleting data from table ""DiscountType"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Deletes by key inside the caller's transaction, so the delete takes effect only when the
   ''' caller commits and is undone by a rollback; stTransaction must belong to scConnection or
   ''' SqlCommand rejects it.
   ''' </summary>
   Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldDiscountTypeID As Long)
      Using otrace As New modPerformance.TraceObject
         Try
            Dim strSQL As String
            strSQL = "DELETE FROM [DiscountType] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60

               scCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

               scCommand.ExecuteNonQuery()
            End Using
         Catch tex As Threading.ThreadAbortException
            otrace.Exception(tex)
            Throw
         Catch ex As Exception
            otrace.Exception(ex)
            Throw New ApplicationException("clsDbDiscountType.Delete: Error deleting data from table ""DiscountType"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Runs the parameter DELETE inside the caller's transaction, which then decides on commit or
   ''' rollback; an empty parameter list targets every row.
   ''' </summary>
   Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
      Using otrace As New modPerformance.TraceObject
         Try
            Dim strSQL As String
            Dim aspParameter As SqlParameter
            Dim arlstWhere As New List(Of String)

            strSQL = "DELETE FROM [DiscountType]"

            For Each aspParameter In aspParams
               If Not aspParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
               arlstWhere.Add("[" & aspParameter.ParameterName.Trim("@"c) & "] = " & aspParameter.ParameterName)
            Next

            If arlstWhere.Count > 0 Then strSQL &= " WHERE " & Join(arlstWhere.ToArray(), " AND ")

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60
               scCommand.Parameters.AddRange(aspParams)

               scCommand.ExecuteNonQuery()
            End Using
         Catch tex As Threading.ThreadAbortException
            otrace.Exception(tex)
            Throw
         Catch ex As Exception
            otrace.Exception(ex)
            Throw New ApplicationException("clsDbDiscountType.Delete: Error deleting data from table ""DiscountType"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Searches rows already in dtTable and sends nothing to the database: the parameters become a
   ''' DataTable.Select filter expression, and the first matching row is returned, or Nothing if
   ''' none match. The column name is the parameter name minus its first character only, without
   ''' brackets.
   ''' </summary>
   Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDbDiscountType.clsDtDiscountType, ByVal ParamArray aspParams() As SqlParameter) As clsDbDiscountType.clsDrDiscountType
      Using otrace As New modPerformance.TraceObject
         Dim arlstWhere As New List(Of String)
         Try
            Dim aspParameter As SqlParameter
            Dim adrSelectedRows() As clsDbDiscountType.clsDrDiscountType

            For Each aspParameter In aspParams
               If Not aspParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
               ' Types are tested in this order, so a String is always quoted even when it looks
               ' numeric: "10" becomes a comparison with '10', not with 10.
               If TypeOf aspParameter.Value Is String Then
                  ' Single quotes are doubled for the expression syntax, so Staff's becomes
                  ' 'Staff''s'.
                  arlstWhere.Add(aspParameter.ParameterName.Substring(1) & " = '" & CType(aspParameter.Value, String).Replace("'", "''") & "'")
               ElseIf TypeOf aspParameter.Value Is Boolean Then
                  ' Concatenating a Boolean yields "True" or "False", which the filter syntax
                  ' accepts as Boolean literals.
                  arlstWhere.Add(aspParameter.ParameterName.Substring(1) & " = " & CType(aspParameter.Value, Boolean))
               ElseIf TypeOf aspParameter.Value Is DateTime Then
                  ' DataTable expressions read dates between # signs; the fixed invariant format
                  ' keeps month-first order and seven fractional digits whatever the thread
                  ' culture is.
                  arlstWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, aspParameter.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", aspParameter.Value))
               ElseIf IsNumeric(aspParameter.Value) Then
                  ' The invariant culture keeps "." as the decimal separator, so 12.5 is written
                  ' 12.5 even where the current culture would write 12,5.
                  arlstWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, aspParameter.ParameterName.Substring(1) & " = {0}", aspParameter.Value))
               ElseIf TypeOf aspParameter.Value Is Guid Then
                  ' A Guid is compared as its quoted string form.
                  arlstWhere.Add(aspParameter.ParameterName.Substring(1) & " = '" & aspParameter.Value.ToString & "'")
               Else
                  ' A DBNull value reaches this branch and is rejected; a Nothing value fails on
                  ' GetType, and the Catch below wraps that error.
                  Throw New ApplicationException("Cannot select by data type '" & aspParameter.Value.GetType.ToString & "' on field [" & aspParameter.ParameterName.Substring(1) & "]")
               End If
            Next

            ' Conditions are joined with AND; with no parameters the filter is an empty string,
            ' which Select treats as no filter, returning every row.
            adrSelectedRows = dtTable.Select(String.Join(" AND ", arlstWhere.ToArray))

            If adrSelectedRows Is Nothing OrElse adrSelectedRows.Length = 0 Then Return Nothing
            ' Only the first match is returned, even when several rows qualify.
            Return adrSelectedRows(0)
         Catch ex As Threading.ThreadAbortException
            ' Rethrown without being passed to the trace object.
            Throw
         Catch ex As Exception
            otrace.Exception(ex)
            Throw New ApplicationException("clsDbDiscountType.LookupDataRowFromTable: Error filtering data in table ""DiscountType"": " & ex.Message, ex)
         End Try
      End Using

   End Function

   ''' <summary>
   ''' Like LookupDataRowFromTable, but copies every matching row into a new clsDtDiscountType and
   ''' returns it, empty rather than Nothing when nothing matches.
   ''' </summary>
   Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDbDiscountType.clsDtDiscountType, ByVal ParamArray aspParams() As SqlParameter) As clsDbDiscountType.clsDtDiscountType
      Using otrace As New modPerformance.TraceObject
         Dim arlstWhere As New List(Of String)
         Dim dtReturn As clsDbDiscountType.clsDtDiscountType
         Try
            Dim aspParameter As SqlParameter
            Dim adrSelectedRows() As clsDbDiscountType.clsDrDiscountType
            Dim drThisRow As clsDbDiscountType.clsDrDiscountType

            dtReturn = New clsDbDiscountType.clsDtDiscountType()

            For Each aspParameter In aspParams
               If Not aspParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
               ' Parameters become filter terms by the same type-ordered conversion as in
               ' LookupDataRowFromTable.
               If TypeOf aspParameter.Value Is String Then
                  arlstWhere.Add(aspParameter.ParameterName.Substring(1) & " = '" & CType(aspParameter.Value, String).Replace("'", "''") & "'")
               ElseIf TypeOf aspParameter.Value Is Boolean Then
                  arlstWhere.Add(aspParameter.ParameterName.Substring(1) & " = " & CType(aspParameter.Value, Boolean))
               ElseIf TypeOf aspParameter.Value Is DateTime Then
                  arlstWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, aspParameter.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", aspParameter.Value))
               ElseIf IsNumeric(aspParameter.Value) Then
                  arlstWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, aspParameter.ParameterName.Substring(1) & " = {0}", aspParameter.Value))
               ElseIf TypeOf aspParameter.Value Is Guid Then
                  arlstWhere.Add(aspParameter.ParameterName.Substring(1) & " = '" & aspParameter.Value.ToString & "'")
               Else
                  Throw New ApplicationException("Cannot select by data type '" & aspParameter.Value.GetType.ToString & "' on field [" & aspParameter.ParameterName.Substring(1) & "]")
               End If
            Next

            adrSelectedRows = dtTable.Select(String.Join(" AND ", arlstWhere.ToArray))

            If Not adrSelectedRows Is Nothing Then
               For Each drThisRow In adrSelectedRows
                  ' ImportRow copies values and row state into dtReturn, so dtTable keeps its own
                  ' rows and edits to the returned rows do not touch it.
                  dtReturn.ImportRow(drThisRow)
               Next
            End If
         Catch ex As Threading.ThreadAbortException
            Throw
         Catch ex As Exception
            otrace.Exception(ex)
            Throw New ApplicationException("clsDbDiscountType.LookupDataTableFromTable: Error filtering data in table ""DiscountType"": " & ex.Message, ex)
         End Try

         ' Reached only when no exception was thrown, since every Catch rethrows.
         Return dtReturn
      End Using

   End Function

End Class
