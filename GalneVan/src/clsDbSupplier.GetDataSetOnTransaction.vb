' Reads rows of the Supplier table into the typed containers clsDtSupplier and clsDsSupplier
' through ADO.NET, using a connection and transaction passed in by the caller, except Fill, which
' opens its own connection. Every method builds the same sixteen-column SELECT. Some add a WHERE
' clause, either from a supplier code or from SqlParameters whose names double as column names.
' The sort variants add an ORDER BY produced by BuildOrderBy, which accepts only the column names
' in s_astrSortColumns. A SqlDataAdapter then fills a new container, and any failure is passed to
' the profiler object before it is rethrown, wrapped in an ApplicationException except for
' ThreadAbortException.
Partial Public NotInheritable Class clsDbSupplier

  ''' <summary>
  ''' Returns a new typed table holding every row whose code equals strfldSupplierCode, or an empty
  ''' table when none match. The caller owns the connection and transaction and must keep the
  ''' connection open while a transaction is active on it.
  ''' </summary>
  Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strfldSupplierCode As String) As clsDtSupplier

    ' The profiler object wraps the whole body in a Using block, so it is disposed on the normal
    ' return and also when an exception escapes the Try.
    Using tmpProfiler As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        strSQL = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] " & _
             "FROM [Supplier] " & _
             "WHERE [fldSupplierCode] = @fldSupplierCode"

        ' The transaction is attached to the command because SqlClient refuses to run a command on
        ' a connection that has a pending local transaction unless the command is enlisted in that
        ' transaction.
        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          ' The timeout is in seconds, so a slow query is abandoned after one minute and surfaces
          ' through the general Exception handler.
          scCmd.CommandTimeout = 60
          ' The code is bound as a parameter, so a value containing a quote, such as O'Brien,
          ' travels as data and is never spliced into the statement text.
          scCmd.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)

          Using daDataAdapter As New SqlClient.SqlDataAdapter(scCmd)
            Dim dtSupplier As New clsDtSupplier()
            ' The adapter matches result columns to the table's columns by name and appends rows;
            ' because the table was just created, it ends up holding only this query's rows.
            daDataAdapter.Fill(dtSupplier)
            Return dtSupplier
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        ' A ThreadAbortException is recorded and rethrown with a bare Throw, which keeps its type
        ' and stack. This catch must stay ahead of the general one, which would otherwise wrap it.
        tmpProfiler.Exception(ex)
        Throw
      Catch ex As Exception
        tmpProfiler.Exception(ex)
        ' Any other failure becomes an ApplicationException whose message names the method and
        ' repeats the original message, with the original kept as InnerException for callers that
        ' need it.
        Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
      End Try

    End Using

  End Function 'GetDataTable

  ''' <summary>
  ''' Same lookup as GetDataTable, with rows ordered by strOrderBy. The order expression is
  ''' validated inside the Try, so a rejected sort term reaches the caller as a wrapped
  ''' ApplicationException.
  ''' </summary>
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strfldSupplierCode As String) As clsDtSupplier

    Using tmpProfiler As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        strSQL = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] " & _
             "FROM [Supplier] " & _
             "WHERE [fldSupplierCode] = @fldSupplierCode " & _
             "ORDER BY " & BuildOrderBy(strOrderBy)

        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          scCmd.CommandTimeout = 60
          scCmd.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)

          Using daDataAdapter As New SqlClient.SqlDataAdapter(scCmd)
            Dim dtSupplier As New clsDtSupplier()
            daDataAdapter.Fill(dtSupplier)
            Return dtSupplier
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        tmpProfiler.Exception(ex)
        Throw
      Catch ex As Exception
        tmpProfiler.Exception(ex)
        Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
      End Try

    End Using

  End Function 'GetDataTableSort

  ''' <summary>
  ''' Returns every Supplier row in a new typed DataSet, with no filter and no guaranteed order.
  ''' </summary>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDsSupplier

    Using tmpProfiler As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        strSQL = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] " & _
             "FROM [Supplier]"

        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          scCmd.CommandTimeout = 60

          Using daDataAdapter As New SqlClient.SqlDataAdapter(scCmd)
            Dim dsSupplier As New clsDsSupplier()
            ' The source table name "Supplier" tells the adapter which table of the DataSet
            ' receives the rows. If the DataSet had no table by that name, the adapter would
            ' create one instead.
            daDataAdapter.Fill(dsSupplier, "Supplier")
            Return dsSupplier
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        tmpProfiler.Exception(ex)
        Throw
      Catch ex As Exception
        tmpProfiler.Exception(ex)
        Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
      End Try

    End Using

  End Function 'GetDataSet

  ''' <summary>
  ''' Returns every Supplier row ordered by strOrderBy; an empty or invalid order expression fails
  ''' in BuildOrderBy before any query runs.
  ''' </summary>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDsSupplier

    Using tmpProfiler As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        strSQL = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] " & _
             "FROM [Supplier] " & _
             "ORDER BY " & BuildOrderBy(strOrderBy)

        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          scCmd.CommandTimeout = 60

          Using daDataAdapter As New SqlClient.SqlDataAdapter(scCmd)
            Dim dsSupplier As New clsDsSupplier()
            daDataAdapter.Fill(dsSupplier, "Supplier")
            Return dsSupplier
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        tmpProfiler.Exception(ex)
        Throw
      Catch ex As Exception
        tmpProfiler.Exception(ex)
        Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
      End Try

    End Using

  End Function 'GetDataSetSort

  Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSupplier

    Using tmpProfiler As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        Dim aspParam As SqlClient.SqlParameter
        Dim colstrParams As New Generic.List(Of String)

        strSQL = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] " & _
             "FROM [Supplier]"

        For Each aspParam In aspParams
          ' A name without the leading '@' is rejected before any SQL is built, because the same
          ' name has to work both as a placeholder and as the source of the column name.
          If aspParam.ParameterName.StartsWith("@") = False Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
          End If
          ' Trim removes '@' from both ends of the name, so "@fldSupplierCity" becomes the text
          ' "[fldSupplierCity] = @fldSupplierCity".
          colstrParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
        Next 'aspParam

        ' With no parameters the list stays empty and no WHERE is added, so the call returns the
        ' whole table.
        If colstrParams.Count > 0 Then
          ' Conditions are joined with AND, so all of them must hold. For example, two parameters
          ' give "WHERE [fldSupplierActive] = @fldSupplierActive AND [fldSupplierState] =
          ' @fldSupplierState".
          strSQL &= " WHERE " & Join(colstrParams.ToArray, " AND ")
        End If

        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          scCmd.CommandTimeout = 60
          ' The caller's own parameter objects are added to the command, so their values and types
          ' decide how each placeholder in the generated text is bound.
          scCmd.Parameters.AddRange(aspParams)

          Using daDataAdapter As New SqlClient.SqlDataAdapter(scCmd)
            Dim dsSupplier As New clsDsSupplier()
            daDataAdapter.Fill(dsSupplier, "Supplier")
            Return dsSupplier
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        tmpProfiler.Exception(ex)
        Throw
      Catch ex As Exception
        tmpProfiler.Exception(ex)
        Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
      End Try

    End Using

  End Function 'GetDataSet

  ''' <summary>
  ''' Same equality filter as the ParamArray GetDataSet, followed by the validated ORDER BY.
  ''' </summary>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSupplier

    Using tmpProfiler As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        Dim aspParam As SqlClient.SqlParameter
        Dim colstrParams As New Generic.List(Of String)

        strSQL = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] " & _
             "FROM [Supplier]"

        For Each aspParam In aspParams
          If aspParam.ParameterName.StartsWith("@") = False Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
          End If
          colstrParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
        Next 'aspParam

        If colstrParams.Count > 0 Then
          strSQL &= " WHERE " & Join(colstrParams.ToArray, " AND ")
        End If

        ' ORDER BY has to come after any WHERE clause, so it is appended only once the filter text
        ' is complete.
        strSQL &= " ORDER BY " & BuildOrderBy(strOrderBy)

        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          scCmd.CommandTimeout = 60
          scCmd.Parameters.AddRange(aspParams)

          Using daDataAdapter As New SqlClient.SqlDataAdapter(scCmd)
            Dim dsSupplier As New clsDsSupplier()
            daDataAdapter.Fill(dsSupplier, "Supplier")
            Return dsSupplier
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        tmpProfiler.Exception(ex)
        Throw
      Catch ex As Exception
        tmpProfiler.Exception(ex)
        Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
      End Try

    End Using

  End Function 'GetDataSetSort

  ''' <summary>
  ''' Like the ParamArray GetDataSet, except that a parameter holding a String is compared with LIKE
  ''' while any other value is compared with '='.
  ''' </summary>
  Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSupplier

    Using tmpProfiler As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        Dim aspParam As SqlClient.SqlParameter
        Dim colstrParams As New Generic.List(Of String)

        strSQL = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] " & _
             "FROM [Supplier]"

        For Each aspParam In aspParams
          If aspParam.ParameterName.StartsWith("@") = False Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
          End If

          ' Only a value of type String gets LIKE. Numbers, booleans, Nothing and DBNull.Value all
          ' fall through to '='.
          If TypeOf aspParam.Value Is String Then
            ' No % or _ is added here, so the value must already carry any wildcards. For example,
            ' "Smi%" matches names starting with Smi, while "Smith" matches only that exact text.
            colstrParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
          Else
            colstrParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
          End If
        Next 'aspParam

        If colstrParams.Count > 0 Then
          strSQL &= " WHERE " & Join(colstrParams.ToArray, " AND ")
        End If

        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          scCmd.CommandTimeout = 60
          scCmd.Parameters.AddRange(aspParams)

          Using daDataAdapter As New SqlClient.SqlDataAdapter(scCmd)
            Dim dsSupplier As New clsDsSupplier()
            daDataAdapter.Fill(dsSupplier, "Supplier")
            Return dsSupplier
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        tmpProfiler.Exception(ex)
        Throw
      Catch ex As Exception
        tmpProfiler.Exception(ex)
        Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
      End Try

    End Using

  End Function 'GetDataSetLike

  ''' <summary>
  ''' LIKE or equality filter as in GetDataSetLike, followed by the validated ORDER BY clause.
  ''' </summary>
  Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSupplier

    Using tmpProfiler As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        Dim aspParam As SqlClient.SqlParameter
        Dim colstrParams As New Generic.List(Of String)

        strSQL = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] " & _
             "FROM [Supplier]"

        For Each aspParam In aspParams
          If aspParam.ParameterName.StartsWith("@") = False Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
          End If

          If TypeOf aspParam.Value Is String Then
            colstrParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
          Else
            colstrParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
          End If
        Next 'aspParam

        If colstrParams.Count > 0 Then
          strSQL &= " WHERE " & Join(colstrParams.ToArray, " AND ")
        End If

        ' The ORDER BY is appended after the WHERE clause, matching the order SQL requires.
        strSQL &= " ORDER BY " & BuildOrderBy(strOrderBy)

        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          scCmd.CommandTimeout = 60
          scCmd.Parameters.AddRange(aspParams)

          Using daDataAdapter As New SqlClient.SqlDataAdapter(scCmd)
            Dim dsSupplier As New clsDsSupplier()
            daDataAdapter.Fill(dsSupplier, "Supplier")
            Return dsSupplier
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        tmpProfiler.Exception(ex)
        Throw
      Catch ex As Exception
        tmpProfiler.Exception(ex)
        Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
      End Try

    End Using

  End Function 'GetDataSetLikeSort

  ''' <summary>
  ''' Same query and binding as GetDataTable, but the rows go into the "Supplier" table of a new
  ''' typed DataSet instead of a standalone table.
  ''' </summary>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strfldSupplierCode As String) As clsDsSupplier

    Using tmpProfiler As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        strSQL = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] " & _
             "FROM [Supplier] " & _
             "WHERE [fldSupplierCode] = @fldSupplierCode"

        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          scCmd.CommandTimeout = 60
          scCmd.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)

          Using daDataAdapter As New SqlClient.SqlDataAdapter(scCmd)
            Dim dsSupplier As New clsDsSupplier()
            daDataAdapter.Fill(dsSupplier, "Supplier")
            Return dsSupplier
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        tmpProfiler.Exception(ex)
        Throw
      Catch ex As Exception
        tmpProfiler.Exception(ex)
        Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
      End Try

    End Using

  End Function 'GetDataSet

  ''' <summary>
  ''' Runs the same code lookup as the single-code GetDataSet and returns a DataSet, which holds
  ''' zero rows when the code is absent.
  ''' </summary>
  Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strfldSupplierCode As String) As clsDsSupplier

    Using tmpProfiler As New modPerformance.TraceObject

      Try
        Dim strSQL As String

        strSQL = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] " & _
             "FROM [Supplier] " & _
             "WHERE [fldSupplierCode] = @fldSupplierCode"

        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          scCmd.CommandTimeout = 60
          scCmd.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)

          Using daDataAdapter As New SqlClient.SqlDataAdapter(scCmd)
            Dim dsSupplier As New clsDsSupplier()
            daDataAdapter.Fill(dsSupplier, "Supplier")
            Return dsSupplier
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        tmpProfiler.Exception(ex)
        Throw
      Catch ex As Exception
        tmpProfiler.Exception(ex)
        Throw New ApplicationException("clsDbSupplier.GetRecord: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
      End Try

    End Using

  End Function 'GetRecord

  ''' <summary>
  ''' Equality filter built from parameter names, identical to the ParamArray GetDataSet. Nothing
  ''' limits the result to one row, so a filter on a non-key column can return many.
  ''' </summary>
  Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSupplier

    Using tmpProfiler As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        Dim aspParam As SqlClient.SqlParameter
        Dim colstrParams As New Generic.List(Of String)

        strSQL = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] " & _
             "FROM [Supplier]"

        For Each aspParam In aspParams
          If aspParam.ParameterName.StartsWith("@") = False Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
          End If
          colstrParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
        Next 'aspParam

        If colstrParams.Count > 0 Then
          strSQL &= " WHERE " & Join(colstrParams.ToArray, " AND ")
        End If

        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          scCmd.CommandTimeout = 60
          scCmd.Parameters.AddRange(aspParams)

          Using daDataAdapter As New SqlClient.SqlDataAdapter(scCmd)
            Dim dsSupplier As New clsDsSupplier()
            daDataAdapter.Fill(dsSupplier, "Supplier")
            Return dsSupplier
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        tmpProfiler.Exception(ex)
        Throw
      Catch ex As Exception
        tmpProfiler.Exception(ex)
        Throw New ApplicationException("clsDbSupplier.GetRecord: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
      End Try

    End Using

  End Function 'GetRecord

  ''' <summary>
  ''' LIKE for String values and '=' for everything else, as in GetDataSetLike; error messages name
  ''' GetRecord.
  ''' </summary>
  Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSupplier

    Using tmpProfiler As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        Dim aspParam As SqlClient.SqlParameter
        Dim colstrParams As New Generic.List(Of String)

        strSQL = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] " & _
             "FROM [Supplier]"

        For Each aspParam In aspParams
          If aspParam.ParameterName.StartsWith("@") = False Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
          End If

          If TypeOf aspParam.Value Is String Then
            colstrParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
          Else
            colstrParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
          End If
        Next 'aspParam

        If colstrParams.Count > 0 Then
          strSQL &= " WHERE " & Join(colstrParams.ToArray, " AND ")
        End If

        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          scCmd.CommandTimeout = 60
          scCmd.Parameters.AddRange(aspParams)

          Using daDataAdapter As New SqlClient.SqlDataAdapter(scCmd)
            Dim dsSupplier As New clsDsSupplier()
            daDataAdapter.Fill(dsSupplier, "Supplier")
            Return dsSupplier
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        tmpProfiler.Exception(ex)
        Throw
      Catch ex As Exception
        tmpProfiler.Exception(ex)
        Throw New ApplicationException("clsDbSupplier.GetRecord: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
      End Try

    End Using

  End Function 'GetRecordLike


  ''' <summary>
  ''' Appends every Supplier row to a DataSet supplied by the caller, which need not be typed. It
  ''' uses its own connection and takes no transaction, so it cannot see uncommitted changes made
  ''' inside another caller's transaction.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

    Using tmpProfiler As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        strSQL = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] " & _
             "FROM [Supplier]"

        ' The connection comes from the shared g_strConnectionString and is disposed by the Using
        ' block even when the fill throws.
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          ' The connection is opened explicitly before the command runs, and Open failures such as
          ' a bad connection string land in the general catch.
          scConnection.Open()
          Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection)
            scCmd.CommandTimeout = 60

            Using daDataAdapter As New SqlClient.SqlDataAdapter(scCmd)
              ' Rows go into the caller's "Supplier" table, which is created if absent. Existing
              ' rows stay, and when that table has a primary key, rows with matching keys are
              ' updated rather than duplicated.
              daDataAdapter.Fill(dsDataSet, "Supplier")
            End Using
          End Using
          scConnection.Close()
        End Using
        ' Returning from inside the Using blocks still disposes both the connection and the
        ' profiler object.
        Return

      Catch ex As Threading.ThreadAbortException
        tmpProfiler.Exception(ex)
        Throw
      Catch ex As Exception
        tmpProfiler.Exception(ex)
        Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
      End Try

    End Using

  End Sub 'Fill

  ''' <summary>
  ''' The only column names accepted for sorting. They also supply the canonical spelling, so a
  ''' caller's casing never reaches the SQL text.
  ''' </summary>
  Private Shared ReadOnly s_astrSortColumns As String() = {"fldSupplierCode", "fldSupplierName", "fldSupplierAddress", "fldSupplierCity", "fldSupplierPostCode", "fldSupplierTel", "fldSupplierFax", "fldSupplierEmail", "fldSupplierWeb", "fldSupplierABN", "fldSupplierContact1", "fldSupplierContact2", "fldSupplierActive", "fldSupplierState", "fldSupplierTerms", "fldSupplierExcludeExport"}

  ''' <summary>
  ''' Turns a comma-separated sort expression into a validated ORDER BY list. For example,
  ''' "fldsuppliername desc, [fldSupplierCity]" becomes "[fldSupplierName] DESC, [fldSupplierCity]".
  ''' Any bad term throws, so nothing partial is returned.
  ''' </summary>
  Private Shared Function BuildOrderBy(ByVal strOrderBy As String) As String
    Dim colstrTerms As New Generic.List(Of String)
    ' Splitting on commas makes each comma-delimited piece a term of its own. An empty string
    ' gives one empty term, and Nothing throws before the loop starts.
    For Each strTerm As String In strOrderBy.Split(","c)
      ' Spaces, tabs, carriage returns and line feeds all separate the column from the direction,
      ' and runs of them collapse because empty entries are dropped.
      Dim astrParts As String() = strTerm.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
      ' A term needs a column and at most a direction. A blank term, as in "a,,b" or a trailing
      ' comma, has zero parts, and "fldSupplierName DESC x" has three; both are rejected.
      If astrParts.Length < 1 OrElse astrParts.Length > 2 Then
        Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
      End If
      Dim strColumn As String = astrParts(0)
      ' One pair of surrounding brackets is stripped, so "[fldSupplierCity]" matches. A lone "["
      ' is shorter than two characters and is left untouched, so it fails the lookup.
      If strColumn.Length >= 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then
        strColumn = strColumn.Substring(1, strColumn.Length - 2)
      End If
      ' The lookup ignores case, so "FLDSUPPLIERCODE" finds index 0.
      Dim intIndex As Integer = Array.FindIndex(s_astrSortColumns, Function(s As String) String.Equals(s, strColumn, StringComparison.OrdinalIgnoreCase))
      If intIndex < 0 Then
        Throw New ApplicationException("Invalid sort column: " & astrParts(0))
      End If
      ' The bracketed name is taken from the whitelist rather than from the caller's text, so only
      ' known column names ever reach the statement.
      Dim strTermSql As String = "[" & s_astrSortColumns(intIndex) & "]"
      If astrParts.Length = 2 Then
        ' The direction must be ASC or DESC in any case and is emitted in upper case, so "desc"
        ' becomes "DESC". With no direction given, the database default of ascending applies.
        If String.Equals(astrParts(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrParts(1), "DESC", StringComparison.OrdinalIgnoreCase) Then
          strTermSql &= " " & astrParts(1).ToUpperInvariant()
        Else
          Throw New ApplicationException("Invalid sort direction: " & astrParts(1))
        End If
      End If
      colstrTerms.Add(strTermSql)
    Next
    ' Terms keep the caller's order and are joined with ", ". Because this runs inside the
    ' callers' Try blocks, each exception thrown here reaches callers wrapped in another
    ' ApplicationException.
    Return Join(colstrTerms.ToArray, ", ")
  End Function 'BuildOrderBy

End Class 'clsDbSupplier
