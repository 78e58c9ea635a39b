Imports System.Collections.Generic

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSaleProductRefunds

#Region "Data Retrieval Functions"

#Region "Single Data Row Functions"
    ''' <summary>
    ''' Returns a clsDrSaleProductRefunds object filled with the data taken from the input
    '''   parameters.
    ''' </summary>
    ''' <param name="scConnection">Open database connection.</param>
    ''' <param name="stTransaction">Pending local transaction.</param>
    ''' <param name="aspParams">One or more SqlParameter objects.</param>
    ''' <returns>clsDrSaleProductRefunds</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrSaleProductRefunds

        Using otiTrace As New TraceObject()
            ' Return value
            Dim drData As clsDrSaleProductRefunds = Nothing

            Try
                ' SQL statement to execute
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aslParamList As New List(Of String)

                strSQL = "" & _
                   "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] " & _
                   "FROM [SaleProductRefunds]"

                For Each spParam In aspParams
                    ' This check runs inside the Try, so the exception is caught below and
                    ' rethrown wrapped, with the table message in front of it.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The parameter name without its '@' doubles as the column name, so "@SaleID"
                    ' becomes "[SaleID] = @SaleID". A name that matches no column fails at the
                    ' server. Trim strips '@' from both ends of the name.
                    aslParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With no parameters there is no WHERE clause and every row is read. GetDataRow
                ' then returns the first row of the whole table.
                If aslParamList.Count > 0 Then
                    ' Conditions are joined with AND, so a row must match every parameter. Two
                    ' filters give "[SaleID] = @SaleID AND [SaleProductID] = @SaleProductID".
                    strSQL &= " WHERE " & Join(aslParamList.ToArray(), " AND ")
                End If

                ' The command takes the caller's transaction. SqlClient rejects a command on a
                ' connection with a pending local transaction unless the command is enrolled in
                ' it, so the transaction cannot be dropped here.
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Sixty seconds is double the ADO.NET default of 30. A query that runs longer
                    ' ends in the wrapped ApplicationException.
                    scmCommand.CommandTimeout = 60

                    ' The caller's own SqlParameter objects are added to this command's
                    ' collection. ADO.NET lets a parameter belong to only one collection at a
                    ' time, so each call needs fresh parameter objects.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Using dtData As New clsDtSaleProductRefunds()
                            sdaAdapter.Fill(dtData)

                            ' Only the first row is kept when several match. With no match the
                            ' result stays Nothing, and callers must check for it.
                            If dtData.Rows.Count > 0 Then
                                drData = dtData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown unchanged, so callers see the
                ' ThreadAbortException and not the wrapper. This handler must stay ahead of the
                ' general Exception handler, or that handler would take the abort first.
                otiTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                ' The wrapper keeps the original exception as InnerException and repeats its
                ' message after the table name. Timeouts, bad column names and the missing-'@'
                ' check all arrive here.
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataRow: Error retrieving data " & _
                                      "from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try

            ' Returning inside the Using block still disposes otiTrace on the way out.
            Return drData
        End Using
    End Function


    ''' <summary>
    ''' Returns a clsDrSaleProductRefunds object filled with the data taken from the input
    '''   parameters. Note: Uses a like clause instead of equals
    ''' </summary>
    ''' <param name="scConnection">Open database connection.</param>
    ''' <param name="stTransaction">Pending local transaction.</param>
    ''' <param name="aspParams">One or more SqlParameter objects.</param>
    ''' <returns>clsDrSaleProductRefunds</returns>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrSaleProductRefunds

        ' Same as GetDataRow, except that String parameter values are compared with LIKE. Only the
        ' first match is returned, or Nothing when no row matches.
        Using otiTrace As New TraceObject()
            ' Return value
            Dim drData As clsDrSaleProductRefunds = Nothing

            Try
                ' SQL statement to execute
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aslParamList As New List(Of String)

                strSQL = "" & _
                   "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] " & _
                   "FROM [SaleProductRefunds]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only String values get LIKE, so the caller puts any wildcards in the value
                    ' itself, e.g. "%damaged%". A Nothing, DBNull, number or other non-string
                    ' value falls to "=". Under SQL Server's default ANSI_NULLS setting, "="
                    ' against DBNull matches no rows.
                    If TypeOf spParam.Value Is String Then
                       aslParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                      aslParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If aslParamList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslParamList.ToArray(), " AND ")
                End If

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Using dtData As New clsDtSaleProductRefunds()
                            sdaAdapter.Fill(dtData)

                            ' Only the first row is kept. When a pattern matches several rows,
                            ' which one comes first is up to the server, because no ORDER BY is
                            ' given.
                            If dtData.Rows.Count > 0 Then
                                ' The typed table creates rows of the row type, and the first one
                                ' is handed back.
                                drData = dtData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataRow: Error retrieving data " & _
                                      "from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try

            Return drData
        End Using
    End Function

   ''' <summary>
   ''' Returns a clsDrSaleProductRefunds object filled with the data taken from the input
   '''   parameters.
   ''' </summary>
   ''' <param name="scConnection">Open database connection.</param>
   ''' <param name="stTransaction">Pending local transaction.</param>
   ''' <param name="intSaleProductRefundID">Database key.</param>
   ''' <returns>clsDrSaleProductRefunds</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSaleProductRefundID As Integer) As clsDrSaleProductRefunds

        ' This is a key lookup with a fixed WHERE clause. No name check is needed because the only
        ' parameter is built here.
        Using otiTrace As New TraceObject()
            ' Return value
            Dim drData As clsDrSaleProductRefunds = Nothing

            Try
                ' SQL statement to execute
                Dim strSQL As String

                strSQL = "" & _
                   "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] " & _
                   "FROM [SaleProductRefunds] " & _
                   "WHERE [SaleProductRefundID] = @SaleProductRefundID"

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the Integer argument, so the key is
                    ' sent as an int parameter.
                    scmCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Using dtData As New clsDtSaleProductRefunds()
                            sdaAdapter.Fill(dtData)

                            If dtData.Rows.Count > 0 Then
                                drData = dtData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataRow: Error retrieving data " & _
                                      "from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try

            Return drData
        End Using
    End Function

#End Region

#Region "Multiple Row Functions"
    ''' <summary>
    ''' Returns a clsDtSaleProductRefunds object filled with the data taken from the input
    '''   parameters.
    ''' </summary>
    ''' <param name="scConnection">Open database connection.</param>
    ''' <param name="stTransaction">Pending local transaction.</param>
    ''' <returns>clsDtSaleProductRefunds</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtSaleProductRefunds

        ' Reads the whole table without a filter. An empty table gives a result with zero rows,
        ' not Nothing.
        Using otiTrace As New TraceObject()
            ' Return value
            Dim dtData As clsDtSaleProductRefunds

            Try
                ' SQL statement to execute
                Dim strSQL As String

                strSQL = "" & _
                   "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] " & _
                   "FROM [SaleProductRefunds]"

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60


                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        ' The table is only created inside the Try, and every failure leaves by
                        ' Throw, so dtData is never returned unassigned.
                        dtData = New clsDtSaleProductRefunds()
                        sdaAdapter.Fill(dtData)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data " & _
                                  "from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try

            Return dtData
        End Using
    End Function

   ''' <summary>
   ''' Returns a clsDtSaleProductRefunds object filled with the data taken from the input
   '''   parameters.
   ''' </summary>
   ''' <param name="strOrderBy">String to be plugged in to the ORDER BY of the SQL Select statement.  Do not include the words "ORDER BY").</param>
   ''' <param name="scConnection">Open database connection.</param>
   ''' <param name="stTransaction">Pending local transaction.</param>
   ''' <returns>clsDtSaleProductRefunds</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtSaleProductRefunds

        ' The caller's sort text is used as the whole ORDER BY clause, with every row included.
        Using otiTrace As New TraceObject()
            ' Return value
            Dim dtData As clsDtSaleProductRefunds

            Try
                ' SQL statement to execute
                Dim strSQL As String

                ' strOrderBy is placed in the SQL verbatim, e.g. "[SaleID] DESC,
                ' [SaleProductRefundID]".
                strSQL = "" & _
                   "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] " & _
                   "FROM [SaleProductRefunds]" & _
                   " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60


                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        dtData = New clsDtSaleProductRefunds()
                        sdaAdapter.Fill(dtData)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data " & _
                                  "from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try

            Return dtData
        End Using
    End Function

   ''' <summary>
   ''' Returns a clsDtSaleProductRefunds object filled with the data taken from the input
   '''   parameters.
   ''' </summary>
   ''' <param name="scConnection">Open database connection.</param>
   ''' <param name="stTransaction">Pending local transaction.</param>
   ''' <param name="aspParams">One or more SqlParameter objects.</param>
   ''' <returns>clsDtSaleProductRefunds</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtSaleProductRefunds

        ' These are the same equality filters as GetDataRow, but every matching row is kept. No
        ' match gives an empty table.
        Using otiTrace As New TraceObject()
            ' Return value
            Dim dtData As clsDtSaleProductRefunds

            Try
                ' SQL statement to execute
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aslParamList As New List(Of String)

                strSQL = "" & _
                   "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] " & _
                   "FROM [SaleProductRefunds]"

                ' As in GetDataRow, each parameter name must start with '@' and, without it, must
                ' name a column.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    aslParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If aslParamList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslParamList.ToArray(), " AND ")
                End If

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        dtData = New clsDtSaleProductRefunds()
                        sdaAdapter.Fill(dtData)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data " & _
                                  "from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try

            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Returns a clsDtSaleProductRefunds object filled with the data taken from the input
    '''   parameters.
    ''' </summary>
    ''' <param name="strOrderBy">String to be plugged in to the ORDER BY of the SQL Select statement.  Do not include the words "ORDER BY").</param>
    ''' <param name="scConnection">Open database connection.</param>
    ''' <param name="stTransaction">Pending local transaction.</param>
    ''' <param name="aspParams">One or more SqlParameter objects.</param>
    ''' <returns>clsDtSaleProductRefunds</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtSaleProductRefunds

        ' Equality filters plus caller sort text. The filters are built first because the sort has
        ' to follow them.
        Using otiTrace As New TraceObject()
            ' Return value
            Dim dtData As clsDtSaleProductRefunds

            Try
                ' SQL statement to execute
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aslParamList As New List(Of String)

                strSQL = "" & _
                   "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] " & _
                   "FROM [SaleProductRefunds]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    aslParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If aslParamList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslParamList.ToArray(), " AND ")
                End If
                ' ORDER BY must come after the WHERE clause in SQL, so it is appended only once
                ' the filters are in place. With no parameters it follows the FROM clause
                ' directly.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        dtData = New clsDtSaleProductRefunds()
                        sdaAdapter.Fill(dtData)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data " & _
                                  "from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try

            Return dtData
        End Using
    End Function


    ''' <summary>
    ''' Returns a clsDtSaleProductRefunds object filled with the data taken from the input
    '''   parameters. Note: Uses a like clause instead of equals
    ''' </summary>
    ''' <param name="scConnection">Open database connection.</param>
    ''' <param name="stTransaction">Pending local transaction.</param>
    ''' <param name="aspParams">One or more SqlParameter objects.</param>
    ''' <returns>clsDtSaleProductRefunds</returns>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtSaleProductRefunds

      ' Pattern search over all matching rows. String values use LIKE and others use "=", and the
      ' conditions are joined with AND.
      Using otiTrace As New TraceObject()
         ' Return value
         Dim dtData As clsDtSaleProductRefunds

         Try
            ' SQL statement to execute
            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim aslParamList As New List(Of String)

            strSQL = "" & _
               "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] " & _
               "FROM [SaleProductRefunds]"

            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Same rule as the single-row version: String values are matched with LIKE and
               ' carry their own wildcards, and every other value type uses "=".
               If TypeOf spParam.Value Is String Then
                  aslParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  aslParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next

            If aslParamList.Count > 0 Then
               strSQL &= " WHERE " & Join(aslParamList.ToArray(), " AND ")
            End If

            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60

               scmCommand.Parameters.AddRange(aspParams)

               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  dtData = New clsDtSaleProductRefunds()
                  sdaAdapter.Fill(dtData)
               End Using
            End Using
         Catch ex As Threading.ThreadAbortException
            otiTrace.Exception(ex)
            Throw
         Catch ex As Exception
            otiTrace.Exception(ex)
            Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data " & _
                                  "from table ""SaleProductRefunds"": " & ex.Message, ex)
         End Try

         Return dtData
      End Using
   End Function

   ''' <summary>
   ''' Returns a clsDtSaleProductRefunds object filled with the data taken from the input
   '''   parameters. Note: Uses a like clause instead of equals
   ''' </summary>
   ''' <param name="strOrderBy">String to be plugged in to the ORDER BY of the SQL Select statement.  Do not include the words "ORDER BY").</param>
   ''' <param name="scConnection">Open database connection.</param>
   ''' <param name="stTransaction">Pending local transaction.</param>
   ''' <param name="aspParams">One or more SqlParameter objects.</param>
   ''' <returns>clsDtSaleProductRefunds</returns>
   Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtSaleProductRefunds

      ' Pattern search with caller sort text appended after the filters.
      Using otiTrace As New TraceObject()
         ' Return value
         Dim dtData As clsDtSaleProductRefunds

         Try
            ' SQL statement to execute
            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim aslParamList As New List(Of String)

            strSQL = "" & _
               "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] " & _
               "FROM [SaleProductRefunds]"

            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Same LIKE-or-equals choice as above. The ORDER BY is appended after the filters.
               If TypeOf spParam.Value Is String Then
                  aslParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  aslParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next

            If aslParamList.Count > 0 Then
               strSQL &= " WHERE " & Join(aslParamList.ToArray(), " AND ")
            End If
            ' The sort text goes in verbatim and follows the WHERE clause.
            strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60

               scmCommand.Parameters.AddRange(aspParams)

               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  dtData = New clsDtSaleProductRefunds()
                  sdaAdapter.Fill(dtData)
               End Using
            End Using
         Catch ex As Threading.ThreadAbortException
            otiTrace.Exception(ex)
            Throw
         Catch ex As Exception
            otiTrace.Exception(ex)
            Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data " & _
                                  "from table ""SaleProductRefunds"": " & ex.Message, ex)
         End Try

         Return dtData
      End Using
   End Function
    ''' <summary>
    ''' Returns a clsDtSaleProductRefunds object filled with the data taken from the input
    '''   parameters.
    ''' </summary>
    ''' <param name="scConnection">Open database connection.</param>
    ''' <param name="stTransaction">Pending local transaction.</param>
    ''' <param name="intSaleProductRefundID">Database key.</param>
    ''' <returns>clsDtSaleProductRefunds</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSaleProductRefundID As Integer) As clsDtSaleProductRefunds

        ' This returns a table rather than a row, so no match gives an empty table instead of
        ' Nothing.
        Using otiTrace As New TraceObject()
            ' Return value
            Dim dtData As clsDtSaleProductRefunds

            Try
                ' SQL statement to execute
                Dim strSQL As String

                strSQL = "" & _
                   "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] " & _
                   "FROM [SaleProductRefunds] " & _
                   "WHERE [SaleProductRefundID] = @SaleProductRefundID"

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        dtData = New clsDtSaleProductRefunds()
                        sdaAdapter.Fill(dtData)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data " & _
                                  "from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try

            Return dtData
        End Using
    End Function

   ''' <summary>
   ''' Returns a clsDtSaleProductRefunds object filled with the data taken from the input
   '''   parameters.
   ''' </summary>
   ''' <param name="strOrderBy">String to be plugged in to the ORDER BY of the SQL Select statement.  Do not include the words "ORDER BY").</param>
   ''' <param name="scConnection">Open database connection.</param>
   ''' <param name="stTransaction">Pending local transaction.</param>
   ''' <param name="intSaleProductRefundID">Database key.</param>
   ''' <returns>clsDtSaleProductRefunds</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSaleProductRefundID As Integer) As clsDtSaleProductRefunds

        ' The sort text follows the fixed key filter, so it only orders the rows that match the
        ' key.
        Using otiTrace As New TraceObject()
            ' Return value
            Dim dtData As clsDtSaleProductRefunds

            Try
                ' SQL statement to execute
                Dim strSQL As String

                strSQL = "" & _
                   "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] " & _
                   "FROM [SaleProductRefunds] " & _
                   "WHERE [SaleProductRefundID] = @SaleProductRefundID"
                ' ORDER BY is appended after the WHERE clause. The trailing space before it
                ' matters, because the filter string ends without one.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        dtData = New clsDtSaleProductRefunds()
                        sdaAdapter.Fill(dtData)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data " & _
                                  "from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try

            Return dtData
        End Using
    End Function

#End Region

#Region "Strongly-Typed DataSet Functions"
    ''' <summary>
    ''' Returns a clsDsSaleProductRefunds object filled with the data from the
    '''   database.
    ''' </summary>
    ''' <param name="scConnection">Open database connection.</param>
    ''' <param name="stTransaction">Pending local transaction.</param>
    ''' <returns>clsDsSaleProductRefunds</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsSaleProductRefunds

        ' Fills the typed data set with every row of the table.
        Using otiTrace As New TraceObject()
            ' Return value
            Dim dsData As clsDsSaleProductRefunds

            Try
                ' SQL statement to execute
                Dim strSQL As String

                strSQL = "" & _
                   "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] " & _
                   "FROM [SaleProductRefunds]"

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        dsData = New clsDsSaleProductRefunds()
                        ' Naming the source table sends the rows into the typed set's
                        ' "SaleProductRefunds" table. Without the name, Fill would add a new table
                        ' called "Table" and leave the typed one empty.
                        sdaAdapter.Fill(dsData, "SaleProductRefunds")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataSet: Error retrieving data " & _
                                  "from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try

            Return dsData
        End Using
    End Function

   ''' <summary>
   ''' Returns a clsDsSaleProductRefunds object filled with the data from the
   '''   database.
   ''' </summary>
   ''' <param name="strOrderBy">String to be plugged in to the ORDER BY of the SQL Select statement.  Do not include the words "ORDER BY").</param>
   ''' <param name="scConnection">Open database connection.</param>
   ''' <param name="stTransaction">Pending local transaction.</param>
   ''' <returns>clsDsSaleProductRefunds</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsSaleProductRefunds

        ' Same as GetDataSet, with the caller's sort text appended verbatim to the query.
        Using otiTrace As New TraceObject()
            ' Return value
            Dim dsData As clsDsSaleProductRefunds

            Try
                ' SQL statement to execute
                Dim strSQL As String

                strSQL = "" & _
                   "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] " & _
                   "FROM [SaleProductRefunds]" & _
                   " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        dsData = New clsDsSaleProductRefunds()
                        ' The table name must match the typed set's table for the same reason as
                        ' in GetDataSet.
                        sdaAdapter.Fill(dsData, "SaleProductRefunds")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataSet: Error retrieving data " & _
                                  "from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try

            Return dsData
        End Using
    End Function

#End Region

#End Region

End Class
