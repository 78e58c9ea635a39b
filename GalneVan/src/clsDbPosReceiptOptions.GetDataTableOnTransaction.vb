' Reads rows of the PosReceiptOptions table into a new clsDtPosReceiptOptions table or
' clsDsPosReceiptOptions set, over a connection and transaction that the caller passes in. Each
' query method builds the same four-column SELECT. It then may add a WHERE clause, built either
' from caller-supplied SqlParameters or from the two key values, and may append an ORDER BY string
' that must first pass CheckOrderBy. The finished command is run through a SqlDataAdapter with a
' 60-second timeout. Parameter names double as column names, so each is checked against a strict
' pattern before it is put into the SQL text, while the values only travel as parameters. The Like
' variants compare string-valued parameters with LIKE instead of equality, and failures are passed
' to the trace object and rethrown wrapped in an ApplicationException, except
' ThreadAbortException, which is rethrown as is.
Imports System.Text.RegularExpressions

Imports Valtatia.Logging
Imports Valtatia.PosSync

Partial Public NotInheritable Class clsDbPosReceiptOptions


#Region "Table Level Functions"

  ''' <summary>
  ''' Returns a DataTable with the data in PosReceiptOptions
  ''' </summary>
  ''' <param name="strOrderBy">The fields to sort on. These fields are inserted directly in the ORDER BY clause of the query. Cannot be null or an empty.</param>
  Friend Shared Function GetDataTableSort(
                            ByVal strOrderBy As String,
                            ByVal scConnection As SqlClient.SqlConnection,
                            ByVal stTransaction As SqlClient.SqlTransaction) _
                            As clsDtPosReceiptOptions
    ' The trace object lives for the whole call, so both catch blocks below can hand it the
    ' exception before the Using block disposes it.
    Using Trace As New TraceObject
      Try

        ' CheckOrderBy runs while this string is being built, inside the Try, so an invalid sort
        ' string throws before any command exists and reaches the caller wrapped by the generic
        ' catch below. For example, "ReceiptName, [ReceiptOptionSortOrder] DESC" gives "... FROM
        ' [PosReceiptOptions] ORDER BY ReceiptName, [ReceiptOptionSortOrder] DESC".
        Dim strSqlCommand As String = "" _
        & "SELECT" _
        & " [ReceiptName]" _
        & ", [ReceiptOptionName]" _
        & ", [ReceiptOptionSortOrder]" _
        & ", [ReceiptOptionValue]" _
        & " FROM [PosReceiptOptions]" _
        & " ORDER BY " & CheckOrderBy(strOrderBy)

        ' The command is enlisted in the caller's transaction, so it reads through that
        ' transaction's connection and sees its uncommitted changes. The connection must already
        ' be open or be openable by the adapter.
        Using scCommand As New SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

          ' Timeout in seconds. A query that runs longer fails with a SqlException, which is
          ' wrapped by the generic catch.
          scCommand.CommandTimeout = 60

          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim dt As New clsDtPosReceiptOptions
            ' Fill adds one row per result row to a freshly created table, so the result holds
            ' only this query's rows. An empty result gives a table with zero rows, not Nothing.
            sdaAdapter.Fill(dt)

            ' Returning inside the Using blocks disposes the adapter and command on the way out,
            ' but the filled table is independent of them and stays usable.
            Return dt
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        ' Only logged, then rethrown with a bare Throw so the original stack trace is kept. The
        ' runtime would raise a thread abort again at the end of the catch anyway, so wrapping it
        ' would gain nothing.
        Trace.Exception(ex)
        Throw

      Catch ex As Exception
        ' Every other failure is wrapped here, including SQL errors, timeouts and the
        ' ApplicationExceptions thrown by the name checks and CheckOrderBy. Callers therefore see
        ' the real cause as the InnerException. The message prefix names GetDataTable for every
        ' DataTable variant in this file, so it does not tell the variants apart in a log.
        Trace.Exception(ex)
        Throw New ApplicationException(
        "clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " _
        & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Returns a DataTable with the data in PosReceiptOptions
  ''' </summary>
  ''' <param name="aspParams">Search parameters</param>
  ''' <remarks>
  ''' When aspParams contains SqlParameters with the ParameterName
  ''' "@FieldName" their value is used in the WHERE clause to 
  ''' retrieve the records of interest. All parameters are considerd
  ''' to be combined using AND.
  ''' </remarks>
  Friend Shared Function GetDataTable(
                            ByVal scConnection As SqlClient.SqlConnection,
                            ByVal stTransaction As SqlClient.SqlTransaction,
                            ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
                            As clsDtPosReceiptOptions
    Using Trace As New TraceObject
      Try
        ' One "[Column] = @Column" condition per parameter, in the order the parameters were
        ' passed. They are joined with AND below.
        Dim strFields As New List(Of String)
        Dim strSqlCommand As String = "" _
        & "SELECT" _
        & " [ReceiptName]" _
        & ", [ReceiptOptionName]" _
        & ", [ReceiptOptionSortOrder]" _
        & ", [ReceiptOptionValue]" _
        & " FROM [PosReceiptOptions]"

        ' ParamArray gives an empty array, never Nothing, when the caller passes no parameters. In
        ' that case the loop does nothing and all rows are returned.
        For Each spParam As SqlClient.SqlParameter In aspParams
          ' This check runs before the pattern check so that a name without a leading '@' gets its
          ' own, clearer message. For example, "ReceiptName" fails here, while "@Receipt Name"
          ' passes and then fails the pattern check.
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException(
            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' The name is put into the SQL text as a column identifier, so only '@' followed by one
          ' or more word characters (letters, digits, underscore) is accepted. That excludes
          ' spaces, brackets, quotes and a second '@'. For example, "@ReceiptName" passes, while
          ' "@Receipt]Name" and "@@ReceiptName" are rejected.
          If Not Regex.IsMatch(spParam.ParameterName, "^@\w+$") Then
            Throw New ApplicationException(
            "Invalid parameter name. Parameter: " & spParam.ParameterName)
          End If
          ' Trim removes '@' from both ends, but the pattern allows only the leading one, so
          ' "@ReceiptName" becomes "[ReceiptName] = @ReceiptName". The column name is not checked
          ' against the four selected columns. An unknown one is rejected by the server when the
          ' command runs.
          strFields.Add(
          "[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        ' With parameters @ReceiptName and @ReceiptOptionSortOrder the clause is " WHERE
        ' [ReceiptName] = @ReceiptName AND [ReceiptOptionSortOrder] = @ReceiptOptionSortOrder".
        If strFields.Count > 0 Then
          strSqlCommand &= " WHERE " & Join(strFields.ToArray, " AND ")
        End If

        Using scCommand As New SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

          scCommand.CommandTimeout = 60
          ' The caller's parameter objects themselves are added, with their values, types and
          ' sizes as the caller set them. ADO.NET refuses to add a SqlParameter that already
          ' belongs to another command's collection, so each call needs parameter objects that are
          ' not attached elsewhere.
          scCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim dt As New clsDtPosReceiptOptions
            sdaAdapter.Fill(dt)

            Return dt
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw

      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException(
        "clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " _
        & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Returns a DataTable with the data in PosReceiptOptions
  ''' </summary>
  ''' <param name="aspParams">Search parameters</param>
  ''' <remarks>
  ''' When aspParams contains SqlParameters with the ParameterName
  ''' "@FieldName" their value is used in the WHERE clause to 
  ''' retrieve the records of interest. All parameters are considerd
  ''' to be combined using AND.
  ''' </remarks>
  Friend Shared Function GetDataTableSort(
                            ByVal strOrderBy As String,
                            ByVal scConnection As SqlClient.SqlConnection,
                            ByVal stTransaction As SqlClient.SqlTransaction,
                            ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
                            As clsDtPosReceiptOptions
    Using Trace As New TraceObject
      Try
        ' Same WHERE construction as the unsorted overload. The only difference is the ORDER BY
        ' appended after it.
        Dim strFields As New List(Of String)
        Dim strSqlCommand As String = "" _
        & "SELECT" _
        & " [ReceiptName]" _
        & ", [ReceiptOptionName]" _
        & ", [ReceiptOptionSortOrder]" _
        & ", [ReceiptOptionValue]" _
        & " FROM [PosReceiptOptions]"

        For Each spParam As SqlClient.SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException(
            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          If Not Regex.IsMatch(spParam.ParameterName, "^@\w+$") Then
            Throw New ApplicationException(
            "Invalid parameter name. Parameter: " & spParam.ParameterName)
          End If
          strFields.Add(
          "[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        If strFields.Count > 0 Then
          strSqlCommand &= " WHERE " & Join(strFields.ToArray, " AND ")
        End If

        ' ORDER BY must follow WHERE in SQL, so it is appended only after the optional WHERE
        ' clause. The order string goes in verbatim once CheckOrderBy accepts it.
        strSqlCommand &= " ORDER BY " & CheckOrderBy(strOrderBy)

        Using scCommand As New SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

          scCommand.CommandTimeout = 60
          ' Only the WHERE clause uses the parameters. The ORDER BY text is literal SQL and cannot
          ' refer to them.
          scCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim dt As New clsDtPosReceiptOptions
            sdaAdapter.Fill(dt)

            Return dt
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw

      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException(
        "clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " _
        & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Returns a DataTable with the data in PosReceiptOptions
  ''' </summary>
  ''' <param name="aspParams">Search parameters</param>
  ''' <remarks>
  ''' When aspParams contains SqlParameters with the ParameterName
  ''' "@FieldName" their value is used in the WHERE clause to 
  ''' retrieve the records of interest. All parameters are considerd
  ''' to be combined using AND.
  ''' </remarks>
  Friend Shared Function GetDataTableLike(
                            ByVal scConnection As SqlClient.SqlConnection,
                            ByVal stTransaction As SqlClient.SqlTransaction,
                            ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
                            As clsDtPosReceiptOptions
    Using Trace As New TraceObject
      Try
        Dim strFields As New List(Of String)
        Dim strSqlCommand As String = "" _
        & "SELECT" _
        & " [ReceiptName]" _
        & ", [ReceiptOptionName]" _
        & ", [ReceiptOptionSortOrder]" _
        & ", [ReceiptOptionValue]" _
        & " FROM [PosReceiptOptions]"

        For Each spParam As SqlClient.SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException(
            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          If Not Regex.IsMatch(spParam.ParameterName, "^@\w+$") Then
            Throw New ApplicationException(
            "Invalid parameter name. Parameter: " & spParam.ParameterName)
          End If
          ' The test looks at the value's runtime type, not at the parameter's SqlDbType. A string
          ' held in an Object is treated as text, while Nothing and DBNull.Value are not strings
          ' and fall through to "=".
          If TypeOf spParam.Value Is String Then
            ' With LIKE, the caller's value acts as a pattern, so '%' and '_' in it are wildcards.
            ' For example, @ReceiptName = "Kit%" gives "[ReceiptName] LIKE @ReceiptName" and
            ' matches every name starting with "Kit". A value without wildcards matches like
            ' equality under the column's collation.
            strFields.Add(
            "[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            ' Values that are not strings, such as an Integer 3 for @ReceiptOptionSortOrder, keep
            ' exact equality: "[ReceiptOptionSortOrder] = @ReceiptOptionSortOrder".
            strFields.Add(
            "[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        If strFields.Count > 0 Then
          strSqlCommand &= " WHERE " & Join(strFields.ToArray, " AND ")
        End If

        Using scCommand As New SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim dt As New clsDtPosReceiptOptions
            sdaAdapter.Fill(dt)

            Return dt
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw

      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException(
        "clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " _
        & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Returns a DataTable with the data in PosReceiptOptions
  ''' </summary>
  ''' <param name="aspParams">Search parameters</param>
  ''' <remarks>
  ''' When aspParams contains SqlParameters with the ParameterName
  ''' "@FieldName" their value is used in the WHERE clause to 
  ''' retrieve the records of interest. All parameters are considerd
  ''' to be combined using AND.
  ''' </remarks>
  Friend Shared Function GetDataTableLikeSort(
                            ByVal strOrderBy As String,
                            ByVal scConnection As SqlClient.SqlConnection,
                            ByVal stTransaction As SqlClient.SqlTransaction,
                            ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
                            As clsDtPosReceiptOptions
    Using Trace As New TraceObject
      Try
        Dim strFields As New List(Of String)
        Dim strSqlCommand As String = "" _
        & "SELECT" _
        & " [ReceiptName]" _
        & ", [ReceiptOptionName]" _
        & ", [ReceiptOptionSortOrder]" _
        & ", [ReceiptOptionValue]" _
        & " FROM [PosReceiptOptions]"

        ' Identical to GetDataTableLike up to the WHERE clause. String values become LIKE
        ' conditions and all others become equality.
        For Each spParam As SqlClient.SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException(
            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          If Not Regex.IsMatch(spParam.ParameterName, "^@\w+$") Then
            Throw New ApplicationException(
            "Invalid parameter name. Parameter: " & spParam.ParameterName)
          End If
          If TypeOf spParam.Value Is String Then
            strFields.Add(
            "[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            strFields.Add(
            "[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        If strFields.Count > 0 Then
          strSqlCommand &= " WHERE " & Join(strFields.ToArray, " AND ")
        End If

        ' Appended after the LIKE/equality clause. For example, "@ReceiptName" = "A%" with order
        ' "ReceiptOptionSortOrder" gives "... WHERE [ReceiptName] LIKE @ReceiptName ORDER BY
        ' ReceiptOptionSortOrder".
        strSqlCommand &= " ORDER BY " & CheckOrderBy(strOrderBy)

        Using scCommand As New SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim dt As New clsDtPosReceiptOptions
            sdaAdapter.Fill(dt)

            Return dt
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw

      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException(
        "clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " _
        & ex.Message, ex)
      End Try
    End Using
  End Function

#End Region


#Region "Record Level Functions"

  ''' <summary>
  ''' Returns a DataTable with the record with the id given 
  ''' from the table PosReceiptOptions
  ''' </summary>
  ''' <remarks>
  ''' When no record is found a DataTable with 0 records is returned 
  ''' </remarks>
  Friend Shared Function GetDataTable(
                             ByVal scConnection As SqlClient.SqlConnection,
                             ByVal stTransaction As SqlClient.SqlTransaction,
                             ByVal strReceiptName As String,
                             ByVal strReceiptOptionName As String) _
                             As clsDtPosReceiptOptions
    Using Trace As New TraceObject
      Try

        ' Looks up one record by the two-part key. The values always go in as parameters, so no
        ' name checks are needed here, and a key with no match yields an empty table.
        Dim strSqlCommand As String = "" _
        & "SELECT" _
        & " [ReceiptName]" _
        & ", [ReceiptOptionName]" _
        & ", [ReceiptOptionSortOrder]" _
        & ", [ReceiptOptionValue]" _
        & " FROM [PosReceiptOptions]" _
        & " WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"

        Using scCommand As New SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

          scCommand.CommandTimeout = 60
          ' AddWithValue infers the SQL type from the .NET String, so the value is sent as
          ' nvarchar. If the argument is Nothing, the parameter has no value and execution fails
          ' with an error about a missing parameter, which reaches the caller wrapped.
          scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
          scCommand.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)

          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim dt As New clsDtPosReceiptOptions
            ' At most the rows that match both key values are added. Zero rows means no such
            ' record.
            sdaAdapter.Fill(dt)

            Return dt
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw

      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException(
        "clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " _
        & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Returns a DataTable with the record with the id given 
  ''' from the table PosReceiptOptions
  ''' </summary>
  ''' <remarks>
  ''' When no record is found a DataTable with 0 records is returned 
  ''' </remarks>
  Friend Shared Function GetDataTableSort(
                             ByVal strOrderBy As String,
                             ByVal scConnection As SqlClient.SqlConnection,
                             ByVal stTransaction As SqlClient.SqlTransaction,
                             ByVal strReceiptName As String,
                             ByVal strReceiptOptionName As String) _
                             As clsDtPosReceiptOptions
    Using Trace As New TraceObject
      Try

        ' The key lookup with a caller-chosen ORDER BY, which only matters when more than one row
        ' shares both key values. The sort string is checked by CheckOrderBy before the key
        ' parameters are added.
        Dim strSqlCommand As String = "" _
        & "SELECT" _
        & " [ReceiptName]" _
        & ", [ReceiptOptionName]" _
        & ", [ReceiptOptionSortOrder]" _
        & ", [ReceiptOptionValue]" _
        & " FROM [PosReceiptOptions]" _
        & " WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName" _
        & " ORDER BY " & CheckOrderBy(strOrderBy)

        Using scCommand As New SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

          scCommand.CommandTimeout = 60
          ' Bound the same way as in the unsorted key lookup. Nothing for either argument leaves
          ' the parameter without a value and the command fails.
          scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
          scCommand.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)

          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim dt As New clsDtPosReceiptOptions
            sdaAdapter.Fill(dt)

            Return dt
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw

      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException(
        "clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " _
        & ex.Message, ex)
      End Try
    End Using
  End Function


#End Region


#Region "DataSet Functions"

  ''' <summary>
  ''' Returns a DataSet with the data in PosReceiptOptions
  ''' </summary>
  Friend Shared Function GetDataSet(
                            ByVal scConnection As SqlClient.SqlConnection,
                            ByVal stTransaction As SqlClient.SqlTransaction) _
                            As clsDsPosReceiptOptions
    Using Trace As New TraceObject
      Try

        ' Same unfiltered SELECT as the DataTable methods, but the result goes into the typed
        ' DataSet, whose message prefix below names GetDataSet instead.
        Dim strSqlCommand As String = "" _
        & "SELECT" _
        & " [ReceiptName]" _
        & ", [ReceiptOptionName]" _
        & ", [ReceiptOptionSortOrder]" _
        & ", [ReceiptOptionValue]" _
        & " FROM [PosReceiptOptions]"

        Using scCommand As New SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

          scCommand.CommandTimeout = 60

          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim ds As New clsDsPosReceiptOptions
            ' The rows land in the DataSet table named "PosReceiptOptions". The adapter uses an
            ' existing table of that name in the typed set, or creates one, so reading code must
            ' use this exact name.
            sdaAdapter.Fill(ds, "PosReceiptOptions")

            Return ds
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw

      Catch ex As Exception
        Trace.Exception(ex)
        ' Wraps the same set of failures as the DataTable methods. Every DataSet variant in this
        ' file uses this GetDataSet message prefix.
        Throw New ApplicationException(
        "clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " _
        & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Returns a DataSet with the data in PosReceiptOptions
  ''' </summary>
  ''' <param name="strOrderBy">The fields to sort on. These fields are inserted directly in the ORDER BY clause of the query. Cannot be null or an empty.</param>
  Friend Shared Function GetDataSetSort(
                            ByVal strOrderBy As String,
                            ByVal scConnection As SqlClient.SqlConnection,
                            ByVal stTransaction As SqlClient.SqlTransaction) _
                            As clsDsPosReceiptOptions
    Using Trace As New TraceObject
      Try

        ' CheckOrderBy is evaluated here, before the command exists, exactly as in
        ' GetDataTableSort.
        Dim strSqlCommand As String = "" _
        & "SELECT" _
        & " [ReceiptName]" _
        & ", [ReceiptOptionName]" _
        & ", [ReceiptOptionSortOrder]" _
        & ", [ReceiptOptionValue]" _
        & " FROM [PosReceiptOptions]" _
        & " ORDER BY " & CheckOrderBy(strOrderBy)

        Using scCommand As New SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

          scCommand.CommandTimeout = 60

          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim ds As New clsDsPosReceiptOptions
            ' Filled under the same table name as the unsorted GetDataSet, so callers read both
            ' results the same way.
            sdaAdapter.Fill(ds, "PosReceiptOptions")

            Return ds
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw

      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException(
        "clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " _
        & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Returns a DataSet with the data in PosReceiptOptions
  ''' </summary>
  ''' <param name="aspParams">Search parameters</param>
  ''' <remarks>
  ''' When aspParams contains SqlParameters with the ParameterName
  ''' "@FieldName" their value is used in the WHERE clause to 
  ''' retrieve the records of interest. All parameters are considerd
  ''' to be combined using AND.
  ''' </remarks>
  Friend Shared Function GetDataSet(
                            ByVal scConnection As SqlClient.SqlConnection,
                            ByVal stTransaction As SqlClient.SqlTransaction,
                            ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
                            As clsDsPosReceiptOptions
    Using Trace As New TraceObject
      Try
        Dim strFields As New List(Of String)
        Dim strSqlCommand As String = "" _
        & "SELECT" _
        & " [ReceiptName]" _
        & ", [ReceiptOptionName]" _
        & ", [ReceiptOptionSortOrder]" _
        & ", [ReceiptOptionValue]" _
        & " FROM [PosReceiptOptions]"

        ' Same name checks and "[Column] = @Column" conditions as the DataTable overload. A
        ' failing name throws before anything is sent to the server.
        For Each spParam As SqlClient.SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException(
            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          If Not Regex.IsMatch(spParam.ParameterName, "^@\w+$") Then
            Throw New ApplicationException(
            "Invalid parameter name. Parameter: " & spParam.ParameterName)
          End If
          strFields.Add(
          "[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        If strFields.Count > 0 Then
          strSqlCommand &= " WHERE " & Join(strFields.ToArray, " AND ")
        End If

        Using scCommand As New SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

          scCommand.CommandTimeout = 60
          ' The caller's parameters are attached to this command, with the same ownership rule as
          ' in the DataTable overload.
          scCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim ds As New clsDsPosReceiptOptions
            ' Only the filtered rows are placed in the "PosReceiptOptions" table of the new
            ' DataSet.
            sdaAdapter.Fill(ds, "PosReceiptOptions")

            Return ds
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw

      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException(
        "clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " _
        & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Returns a DataSet with the data in PosReceiptOptions
  ''' </summary>
  ''' <param name="aspParams">Search parameters</param>
  ''' <remarks>
  ''' When aspParams contains SqlParameters with the ParameterName
  ''' "@FieldName" their value is used in the WHERE clause to 
  ''' retrieve the records of interest. All parameters are considerd
  ''' to be combined using AND.
  ''' </remarks>
  Friend Shared Function GetDataSetSort(
                            ByVal strOrderBy As String,
                            ByVal scConnection As SqlClient.SqlConnection,
                            ByVal stTransaction As SqlClient.SqlTransaction,
                            ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
                            As clsDsPosReceiptOptions
    Using Trace As New TraceObject
      Try
        Dim strFields As New List(Of String)
        Dim strSqlCommand As String = "" _
        & "SELECT" _
        & " [ReceiptName]" _
        & ", [ReceiptOptionName]" _
        & ", [ReceiptOptionSortOrder]" _
        & ", [ReceiptOptionValue]" _
        & " FROM [PosReceiptOptions]"

        For Each spParam As SqlClient.SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException(
            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          If Not Regex.IsMatch(spParam.ParameterName, "^@\w+$") Then
            Throw New ApplicationException(
            "Invalid parameter name. Parameter: " & spParam.ParameterName)
          End If
          strFields.Add(
          "[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        If strFields.Count > 0 Then
          strSqlCommand &= " WHERE " & Join(strFields.ToArray, " AND ")
        End If

        ' Appended after the optional WHERE clause. An empty parameter array gives "... FROM
        ' [PosReceiptOptions] ORDER BY ...".
        strSqlCommand &= " ORDER BY " & CheckOrderBy(strOrderBy)

        Using scCommand As New SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim ds As New clsDsPosReceiptOptions
            sdaAdapter.Fill(ds, "PosReceiptOptions")

            Return ds
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw

      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException(
        "clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " _
        & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Returns a DataSet with the data in PosReceiptOptions
  ''' </summary>
  ''' <param name="aspParams">Search parameters</param>
  ''' <remarks>
  ''' When aspParams contains SqlParameters with the ParameterName
  ''' "@FieldName" their value is used in the WHERE clause to 
  ''' retrieve the records of interest. All parameters are considerd
  ''' to be combined using AND.
  ''' </remarks>
  Friend Shared Function GetDataSetLike(
                            ByVal scConnection As SqlClient.SqlConnection,
                            ByVal stTransaction As SqlClient.SqlTransaction,
                            ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
                            As clsDsPosReceiptOptions
    Using Trace As New TraceObject
      Try
        Dim strFields As New List(Of String)
        Dim strSqlCommand As String = "" _
        & "SELECT" _
        & " [ReceiptName]" _
        & ", [ReceiptOptionName]" _
        & ", [ReceiptOptionSortOrder]" _
        & ", [ReceiptOptionValue]" _
        & " FROM [PosReceiptOptions]"

        For Each spParam As SqlClient.SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException(
            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          If Not Regex.IsMatch(spParam.ParameterName, "^@\w+$") Then
            Throw New ApplicationException(
            "Invalid parameter name. Parameter: " & spParam.ParameterName)
          End If
          ' String-valued parameters use LIKE, so wildcards in their values apply. Other types,
          ' Nothing and DBNull.Value use "=".
          If TypeOf spParam.Value Is String Then
            strFields.Add(
            "[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            strFields.Add(
            "[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        If strFields.Count > 0 Then
          strSqlCommand &= " WHERE " & Join(strFields.ToArray, " AND ")
        End If

        Using scCommand As New SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

          scCommand.CommandTimeout = 60
          ' Attached as the caller built them. The SQL type of each parameter, not the LIKE/=
          ' choice above, decides how the value is sent.
          scCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim ds As New clsDsPosReceiptOptions
            sdaAdapter.Fill(ds, "PosReceiptOptions")

            Return ds
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw

      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException(
        "clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " _
        & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Returns a DataSet with the data in PosReceiptOptions
  ''' </summary>
  ''' <param name="aspParams">Search parameters</param>
  ''' <remarks>
  ''' When aspParams contains SqlParameters with the ParameterName
  ''' "@FieldName" their value is used in the WHERE clause to 
  ''' retrieve the records of interest. All parameters are considerd
  ''' to be combined using AND.
  ''' </remarks>
  Friend Shared Function GetDataSetLikeSort(
                            ByVal strOrderBy As String,
                            ByVal scConnection As SqlClient.SqlConnection,
                            ByVal stTransaction As SqlClient.SqlTransaction,
                            ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
                            As clsDsPosReceiptOptions
    Using Trace As New TraceObject
      Try
        Dim strFields As New List(Of String)
        Dim strSqlCommand As String = "" _
        & "SELECT" _
        & " [ReceiptName]" _
        & ", [ReceiptOptionName]" _
        & ", [ReceiptOptionSortOrder]" _
        & ", [ReceiptOptionValue]" _
        & " FROM [PosReceiptOptions]"

        For Each spParam As SqlClient.SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException(
            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          If Not Regex.IsMatch(spParam.ParameterName, "^@\w+$") Then
            Throw New ApplicationException(
            "Invalid parameter name. Parameter: " & spParam.ParameterName)
          End If
          If TypeOf spParam.Value Is String Then
            strFields.Add(
            "[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            strFields.Add(
            "[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        If strFields.Count > 0 Then
          strSqlCommand &= " WHERE " & Join(strFields.ToArray, " AND ")
        End If

        ' The LIKE/equality clause comes first, then the checked sort order, the same sequence as
        ' in GetDataTableLikeSort.
        strSqlCommand &= " ORDER BY " & CheckOrderBy(strOrderBy)

        Using scCommand As New SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim ds As New clsDsPosReceiptOptions
            ' The sorted, filtered rows go into the "PosReceiptOptions" table of a new typed
            ' DataSet.
            sdaAdapter.Fill(ds, "PosReceiptOptions")

            Return ds
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw

      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException(
        "clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " _
        & ex.Message, ex)
      End Try
    End Using
  End Function

#End Region


  ''' <summary>
  ''' Checks that the sort order only consists of column names,
  ''' each optionally followed by ASC or DESC.
  ''' </summary>
  Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
    ' Nothing is rejected at once. Otherwise the string is split on commas and every piece must
    ' match. A piece may have optional spaces, then an identifier that is either bracketed with no
    ' brackets inside, such as "[Receipt Name]", or word characters. It may have further
    ' dot-separated identifiers, then an optional ASC or DESC in any case. An empty string splits
    ' into one empty piece and fails, and so does a trailing comma, as in "ReceiptName,". A
    ' bracketed name containing a comma, such as "[a,b]", is split into "[a" and "b]" and both
    ' pieces fail.
    If strOrderBy Is Nothing OrElse strOrderBy.Split(","c).Any(
      Function(strItem) Not Regex.IsMatch(strItem, "^\s*(\[[^\[\]]+\]|\w+)(\.(\[[^\[\]]+\]|\w+))*(\s+(ASC|DESC))?\s*$", RegexOptions.IgnoreCase)) Then
      ' Thrown inside the callers' Try blocks, so callers receive it as the InnerException of
      ' their wrapping ApplicationException. The rejected text is included in the message.
      Throw New ApplicationException("Invalid sort order: " & strOrderBy)
    End If
    ' The accepted string is returned unchanged, without trimming or normalizing, and is put
    ' directly into the ORDER BY clause.
    Return strOrderBy
  End Function

End Class
