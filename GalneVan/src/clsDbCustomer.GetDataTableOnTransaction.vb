Option Explicit On
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbCustomer

  ' Checks that a sort clause only holds column names with an optional ASC or DESC
  Private Shared Function IsSafeOrderBy(ByVal strOrderBy As String) As Boolean
    ' Accepts a comma separated list of names, each optionally bracketed and followed by ASC or
    ' DESC, in any letter case. For example "fldCustomerName desc, [fldCustomerID]" passes, while
    ' "LEN(fldCustomerName)" and "" fail. Nothing returns False before the regex runs. Names are
    ' not checked against the table, so an unknown column passes here and fails on the server. A
    ' bare number also matches, and SQL Server then sorts by that position in the select list.
    Return strOrderBy IsNot Nothing AndAlso _
        Regex.IsMatch(strOrderBy, "^\s*\[?\w+\]?(\s+(ASC|DESC))?\s*(,\s*\[?\w+\]?(\s+(ASC|DESC))?\s*)*$", RegexOptions.IgnoreCase)
  End Function

  ''' <summary>
  ''' Fills a new clsDsCustomer from [Customer], using LIKE for String values and "=" for all other
  ''' values. There is no transaction argument, so the command runs without one. SqlClient refuses
  ''' such a command while the connection has a pending local transaction, so call this only when
  ''' none is open. The command timeout is 60 seconds, and a timeout arrives as a SqlException
  ''' wrapped in an ApplicationException.
  ''' </summary>
  Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsCustomer

    ' The trace object is disposed on every path, including when an exception leaves the method.
    Using pfTrace As New TraceObject

      Dim dsCustomer As clsDsCustomer                                              ' Returns a clsDsCustomer object that contains the data from the table
      'Customer'

      Try
        Dim strSQL As String                                                         ' Temporary variable to hold the SQL for the this function
        Dim aspParam As SqlParameter                                                 ' Temporary variable to hold the current parameter in for each
        Dim strWhereArgs As New System.Collections.Generic.List(Of String)           ' Holds the list of where clauses

        ' Get base SQL command
        strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

        ' Loop over each parameter, adding it to the where clause
        For Each aspParam In aspParams

          ' The column name is taken from the parameter name, so each name must be "@" followed by
          ' a column of [Customer]. For example "@fldCustomerCity" becomes "[fldCustomerCity]".
          ' Trim removes every leading and trailing "@". This exception is raised inside the Try,
          ' so the general handler below wraps it again.
          If Not aspParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'." & _
                  " Parameter: " & aspParam.ParameterName)
          End If

          ' LIKE is used only when Value is a String, and the caller supplies any wildcards. For
          ' example "Smi%" matches values starting with Smi, while "Smith" with no wildcard
          ' matches only that text. DBNull, numbers and Booleans take "=".
          If TypeOf aspParam.Value Is String Then

            ' For string types, the "LIKE" operator is used
            strWhereArgs.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                "] LIKE " & aspParam.ParameterName)

          Else

            ' For non-string types, the "=" operator is used
            strWhereArgs.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                "] = " & aspParam.ParameterName)

          End If

        Next

        ' If there are fields for the where clause, add them to the SQL statement
        If (strWhereArgs.Count > 0) Then
          ' Conditions are joined with AND. For example, a String "Sm%" for @fldCustomerName and
          ' True for @fldCustomerActive give "WHERE [fldCustomerName] LIKE @fldCustomerName AND
          ' [fldCustomerActive] = @fldCustomerActive". An empty ParamArray adds no WHERE, so every
          ' row is returned. The same SqlParameter objects are then added to the command. A
          ' SqlParameter can belong to only one parameter collection, so pass new objects on each
          ' call.
          strSQL &= " WHERE " & Join(strWhereArgs.ToArray, " AND ")
        End If

        ' Create a command to get all the records
        Using cmdSelect As New SqlCommand(strSQL, scConnection)

          ' Set the command timeout
          cmdSelect.CommandTimeout = 60

          ' Add parameters to the command
          cmdSelect.Parameters.AddRange(aspParams)

          ' Create an data adapter to fill the table
          Using adpCustomer As New SqlDataAdapter(cmdSelect)

            ' Fill loads the rows into the dataset table named "Customer", creating that table if
            ' the dataset has none. If scConnection is closed, Fill opens it and closes it again
            ' afterwards.
            dsCustomer = New clsDsCustomer
            adpCustomer.Fill(dsCustomer, "Customer")

          End Using

        End Using

      Catch eThreadAbort As System.Threading.ThreadAbortException

        ' A ThreadAbortException is traced and rethrown with a bare Throw, so it keeps its type
        ' and stack instead of being wrapped by the handler below.
        pfTrace.Exception(eThreadAbort)
        Throw

      Catch e As Exception

        ' Every other failure is traced and wrapped, with the original kept as InnerException and
        ' its message appended. This covers SQL errors, timeouts and the validation exceptions
        ' thrown above.
        pfTrace.Exception(e)
        Throw New ApplicationException("clsDbCustomer.GetRecord: Error retrieving data" & _
                 " from table ""Customer"": " & e.Message, e)

      End Try

      ' Reached only after Fill succeeds, because every failure path throws.
      Return (dsCustomer)

    End Using

  End Function

  ''' <summary>
  ''' Reads the whole table and returns its first row, or Nothing when the table is empty. There is
  ''' no ORDER BY, so the server decides which row comes first. stTransaction must be the
  ''' transaction pending on scConnection, or Nothing when none is pending.
  ''' </summary>
  Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
          ByVal stTransaction As SqlTransaction) As clsDrCustomer

    Using pfTrace As New TraceObject

      Dim drCustomer As clsDrCustomer = Nothing                   ' Returns a clsDrCustomer object that contains the data from the table
      'Customer'

      Try
        Dim strSQL As String                                                         ' Temporary variable to hold the SQL for the this function

        ' Get base SQL command
        strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

        ' Create a command to get all the records
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

          ' Set the command timeout
          cmdSelect.CommandTimeout = 60

          ' Create an data adapter to fill the table
          Using adpCustomer As New SqlDataAdapter(cmdSelect)
            Using dtCustomer As New clsDtCustomer

              adpCustomer.Fill(dtCustomer)

              ' Rows(0) is assigned to a clsDrCustomer, and that cast is checked at run time
              ' because this file sets only Option Explicit. The row keeps its Table reference
              ' after the Using ends.
              If dtCustomer.Rows.Count > 0 Then
                drCustomer = dtCustomer.Rows(0)
              End If

            End Using

          End Using

        End Using

      Catch eThreadAbort As System.Threading.ThreadAbortException

        pfTrace.Exception(eThreadAbort)
        Throw

      Catch e As Exception

        pfTrace.Exception(e)
        Throw New ApplicationException("clsDbCustomer.GetDataRow: Error retrieving data" & _
                 " from table ""Customer"": " & e.Message, e)

      End Try

      ' Nothing here means the table had no rows.
      Return (drCustomer)

    End Using

  End Function

  Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
          ByVal stTransaction As SqlTransaction, _
          ByVal ParamArray aspParams() As SqlParameter) As clsDrCustomer

    Using pfTrace As New TraceObject

      Dim drCustomer As clsDrCustomer = Nothing                   ' Returns a clsDrCustomer object that contains the data from the table
      'Customer'

      Try
        Dim strSQL As String                                                         ' Temporary variable to hold the SQL for the this function
        Dim aspParam As SqlParameter                                                 ' Temporary variable to hold the current parameter in for each
        Dim strWhereArgs As New System.Collections.Generic.List(Of String)           ' Holds the list of where clauses

        ' Get base SQL command
        strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

        ' Loop over each parameter, adding it to the where clause
        For Each aspParam In aspParams

          If Not aspParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'." & _
                  " Parameter: " & aspParam.ParameterName)
          End If
          ' For non-string types, the "=" operator is used
          strWhereArgs.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                "] = " & aspParam.ParameterName)
        Next

        ' If there are fields for the where clause, add them to the SQL statement
        If (strWhereArgs.Count > 0) Then
          strSQL &= " WHERE " & Join(strWhereArgs.ToArray, " AND ")
        End If

        ' Create a command to get all the records
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

          ' Set the command timeout
          cmdSelect.CommandTimeout = 60

          ' Add parameters to the command
          cmdSelect.Parameters.AddRange(aspParams)

          ' Create an data adapter to fill the table
          Using adpCustomer As New SqlDataAdapter(cmdSelect)
            Using dtCustomer As New clsDtCustomer

              adpCustomer.Fill(dtCustomer)

              If dtCustomer.Rows.Count > 0 Then
                drCustomer = dtCustomer.Rows(0)
              End If

            End Using

          End Using

        End Using

      Catch eThreadAbort As System.Threading.ThreadAbortException

        pfTrace.Exception(eThreadAbort)
        Throw

      Catch e As Exception

        pfTrace.Exception(e)
        Throw New ApplicationException("clsDbCustomer.GetDataRow: Error retrieving data" & _
                 " from table ""Customer"": " & e.Message, e)

      End Try

      Return (drCustomer)

    End Using

  End Function

  ''' <summary>
  ''' Uses the same filter rules as GetRecordLike, but runs inside stTransaction and returns only
  ''' the first matching row, or Nothing when none match.
  ''' </summary>
  Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrCustomer

    Using pfTrace As New TraceObject

      Dim drCustomer As clsDrCustomer = Nothing                   ' Returns a clsDrCustomer object that contains the data from the table
      'Customer'

      Try
        Dim strSQL As String                                                         ' Temporary variable to hold the SQL for the this function
        Dim aspParam As SqlParameter                                                 ' Temporary variable to hold the current parameter in for each
        Dim strWhereArgs As New System.Collections.Generic.List(Of String)           ' Holds the list of where clauses

        ' Get base SQL command
        strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

        ' Loop over each parameter, adding it to the where clause
        For Each aspParam In aspParams

          If Not aspParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'." & _
                  " Parameter: " & aspParam.ParameterName)
          End If

          If TypeOf aspParam.Value Is String Then

            ' For string types, the "LIKE" operator is used
            strWhereArgs.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                "] LIKE " & aspParam.ParameterName)

          Else

            ' For non-string types, the "=" operator is used
            strWhereArgs.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                "] = " & aspParam.ParameterName)

          End If

        Next

        ' If there are fields for the where clause, add them to the SQL statement
        If (strWhereArgs.Count > 0) Then
          strSQL &= " WHERE " & Join(strWhereArgs.ToArray, " AND ")
        End If

        ' Create a command to get all the records
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

          ' Set the command timeout
          cmdSelect.CommandTimeout = 60

          ' Add parameters to the command
          cmdSelect.Parameters.AddRange(aspParams)

          ' Create an data adapter to fill the table
          Using adpCustomer As New SqlDataAdapter(cmdSelect)
            Using dtCustomer As New clsDtCustomer

              adpCustomer.Fill(dtCustomer)

              If dtCustomer.Rows.Count > 0 Then
                drCustomer = dtCustomer.Rows(0)
              End If

            End Using

          End Using

        End Using

      Catch eThreadAbort As System.Threading.ThreadAbortException

        pfTrace.Exception(eThreadAbort)
        Throw

      Catch e As Exception

        pfTrace.Exception(e)
        Throw New ApplicationException("clsDbCustomer.GetDataRow: Error retrieving data" & _
                 " from table ""Customer"": " & e.Message, e)

      End Try

      Return (drCustomer)

    End Using

  End Function

  ''' <summary>
  ''' Returns the row whose fldCustomerID equals lngfldCustomerID, or Nothing when no row has that
  ''' ID.
  ''' </summary>
  Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
          ByVal stTransaction As SqlTransaction, _
          ByVal lngfldCustomerID As Int64) As clsDrCustomer

    Using pfTrace As New TraceObject

      Dim drCustomer As clsDrCustomer = Nothing                   ' Returns a clsDrCustomer object that contains the data from the table
      'Customer'

      Try

        Dim strSQL As String ' Temporary variable to hold the SQL for the this function

        ' Get base SQL command
        strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]" _
              & " WHERE [fldCustomerID] = @fldCustomerID"

        ' Create a command to get all the records
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

          ' Set the command timeout
          cmdSelect.CommandTimeout = 60

          ' The parameter type is inferred from the Int64 argument, so it is sent as bigint.
          cmdSelect.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

          ' Create an data adapter to fill the table
          Using adpCustomer As New SqlDataAdapter(cmdSelect)
            Using dtCustomer As New clsDtCustomer

              adpCustomer.Fill(dtCustomer)

              If dtCustomer.Rows.Count > 0 Then
                drCustomer = dtCustomer.Rows(0)
              End If

            End Using

          End Using

        End Using

      Catch eThreadAbort As System.Threading.ThreadAbortException

        pfTrace.Exception(eThreadAbort)
        Throw

      Catch e As Exception

        pfTrace.Exception(e)
        Throw New ApplicationException("clsDbCustomer.GetDataRow: Error retrieving data" & _
                 " from table ""Customer"": " & e.Message, e)

      End Try

      Return (drCustomer)

    End Using

  End Function

  ''' <summary>
  ''' Returns every row of [Customer], unfiltered and in the order the server returns them.
  ''' </summary>
  Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtCustomer

    Using pfTrace As New TraceObject

      Dim dtCustomer As clsDtCustomer                                              ' Returns a clsDtCustomer object that contains the data from the table
      'Customer'

      Try
        Dim strSQL As String                                                         ' Temporary variable to hold the SQL for the this function

        ' Get base SQL command
        strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

        ' Create a command to get all the records
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

          ' Set the command timeout
          cmdSelect.CommandTimeout = 60

          ' Create an data adapter to fill the table
          Using adpCustomer As New SqlDataAdapter(cmdSelect)

            dtCustomer = New clsDtCustomer
            adpCustomer.Fill(dtCustomer)

          End Using

        End Using

      Catch eThreadAbort As System.Threading.ThreadAbortException

        pfTrace.Exception(eThreadAbort)
        Throw

      Catch e As Exception

        pfTrace.Exception(e)
        Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data" & _
                 " from table ""Customer"": " & e.Message, e)

      End Try

      Return (dtCustomer)

    End Using

  End Function
  ''' <summary>
  ''' Returns the whole table sorted by strOrderBy. The sort text is validated before any SQL is
  ''' built, because it is spliced in as text rather than passed as a parameter.
  ''' </summary>
  Friend Shared Function GetDataTableSort(strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtCustomer

    Using pfTrace As New TraceObject

      Dim dtCustomer As clsDtCustomer                                              ' Returns a clsDtCustomer object that contains the data from the table
      'Customer'

      Try
        Dim strSQL As String                                                         ' Temporary variable to hold the SQL for the this function

        ' Only column names with an optional direction are allowed in the sort order
        If Not IsSafeOrderBy(strOrderBy) Then
          Throw New ArgumentException("Invalid sort order: " & strOrderBy)
        End If

        ' Get base SQL command
        strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]" & " ORDER BY " & strOrderBy


        ' Create a command to get all the records
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

          ' Set the command timeout
          cmdSelect.CommandTimeout = 60

          ' Create an data adapter to fill the table
          Using adpCustomer As New SqlDataAdapter(cmdSelect)

            dtCustomer = New clsDtCustomer
            adpCustomer.Fill(dtCustomer)

          End Using

        End Using

      Catch eThreadAbort As System.Threading.ThreadAbortException

        pfTrace.Exception(eThreadAbort)
        Throw

      Catch e As Exception

        pfTrace.Exception(e)
        Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data" & _
                 " from table ""Customer"": " & e.Message, e)

      End Try

      Return (dtCustomer)

    End Using

  End Function


  ''' <summary>
  ''' Exact-match filter using "=" for every type. An empty ParamArray returns the whole table.
  ''' </summary>
  Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
          ByVal stTransaction As SqlTransaction, _
          ByVal ParamArray aspParams() As SqlParameter) As clsDtCustomer

    Using pfTrace As New TraceObject

      Dim dtCustomer As clsDtCustomer                                              ' Returns a clsDtCustomer object that contains the data from the table
      'Customer'

      Try
        Dim strSQL As String                                                         ' Temporary variable to hold the SQL for the this function
        Dim aspParam As SqlParameter                                                 ' Temporary variable to hold the current parameter in for each
        Dim strWhereArgs As New System.Collections.Generic.List(Of String)           ' Holds the list of where clauses

        ' Get base SQL command
        strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

        ' Loop over each parameter, adding it to the where clause
        For Each aspParam In aspParams

          If Not aspParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'." & _
                  " Parameter: " & aspParam.ParameterName)
          End If
          ' For non-string types, the "=" operator is used
          strWhereArgs.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                "] = " & aspParam.ParameterName)
        Next

        ' If there are fields for the where clause, add them to the SQL statement
        If (strWhereArgs.Count > 0) Then
          strSQL &= " WHERE " & Join(strWhereArgs.ToArray, " AND ")
        End If

        ' Create a command to get all the records
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

          ' Set the command timeout
          cmdSelect.CommandTimeout = 60

          ' Add parameters to the command
          cmdSelect.Parameters.AddRange(aspParams)

          ' Create an data adapter to fill the table
          Using adpCustomer As New SqlDataAdapter(cmdSelect)

            dtCustomer = New clsDtCustomer
            adpCustomer.Fill(dtCustomer)

          End Using

        End Using

      Catch eThreadAbort As System.Threading.ThreadAbortException

        pfTrace.Exception(eThreadAbort)
        Throw

      Catch e As Exception

        pfTrace.Exception(e)
        Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data" & _
                 " from table ""Customer"": " & e.Message, e)

      End Try

      Return (dtCustomer)

    End Using

  End Function
  ''' <summary>
  ''' Filters with "=" for every parameter, then sorts by strOrderBy. The sort text is spliced into
  ''' the SQL, since ORDER BY cannot take column names as parameters, so it must pass IsSafeOrderBy
  ''' first.
  ''' </summary>
  Friend Shared Function GetDataTableSort(strOrderBy As String, ByVal scConnection As SqlConnection, _
          ByVal stTransaction As SqlTransaction, _
          ByVal ParamArray aspParams() As SqlParameter) As clsDtCustomer

    Using pfTrace As New TraceObject

      Dim dtCustomer As clsDtCustomer                                              ' Returns a clsDtCustomer object that contains the data from the table
      'Customer'

      Try
        Dim strSQL As String                                                         ' Temporary variable to hold the SQL for the this function
        Dim aspParam As SqlParameter                                                 ' Temporary variable to hold the current parameter in for each
        Dim strWhereArgs As New System.Collections.Generic.List(Of String)           ' Holds the list of where clauses

        ' Get base SQL command
        strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

        ' Loop over each parameter, adding it to the where clause
        For Each aspParam In aspParams

          If Not aspParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'." & _
                  " Parameter: " & aspParam.ParameterName)
          End If
          ' For non-string types, the "=" operator is used
          strWhereArgs.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                "] = " & aspParam.ParameterName)
        Next

        ' If there are fields for the where clause, add them to the SQL statement
        If (strWhereArgs.Count > 0) Then
          ' WHERE is appended before ORDER BY because the statement needs ORDER BY to come last.
          ' Keep this order if more clauses are added.
          strSQL &= " WHERE " & Join(strWhereArgs.ToArray, " AND ")
        End If

        ' Only column names with an optional direction are allowed in the sort order
        If Not IsSafeOrderBy(strOrderBy) Then
          Throw New ArgumentException("Invalid sort order: " & strOrderBy)
        End If

        ' Add the sort order
        strSQL &= " ORDER BY " & strOrderBy

        ' Create a command to get all the records
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

          ' Set the command timeout
          cmdSelect.CommandTimeout = 60

          ' Add parameters to the command
          cmdSelect.Parameters.AddRange(aspParams)

          ' Create an data adapter to fill the table
          Using adpCustomer As New SqlDataAdapter(cmdSelect)

            dtCustomer = New clsDtCustomer
            adpCustomer.Fill(dtCustomer)

          End Using

        End Using

      Catch eThreadAbort As System.Threading.ThreadAbortException

        pfTrace.Exception(eThreadAbort)
        Throw

      Catch e As Exception

        pfTrace.Exception(e)
        Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data" & _
                 " from table ""Customer"": " & e.Message, e)

      End Try

      Return (dtCustomer)

    End Using

  End Function

  ''' <summary>
  ''' Returns every row that matches, using LIKE for String values and "=" for all others. An empty
  ''' ParamArray returns the whole table.
  ''' </summary>
  Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtCustomer

    Using pfTrace As New TraceObject

      Dim dtCustomer As clsDtCustomer                                              ' Returns a clsDtCustomer object that contains the data from the table
      'Customer'

      Try
        Dim strSQL As String                                                         ' Temporary variable to hold the SQL for the this function
        Dim aspParam As SqlParameter                                                 ' Temporary variable to hold the current parameter in for each
        Dim strWhereArgs As New System.Collections.Generic.List(Of String)           ' Holds the list of where clauses

        ' Get base SQL command
        strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

        ' Loop over each parameter, adding it to the where clause
        For Each aspParam In aspParams

          If Not aspParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'." & _
                  " Parameter: " & aspParam.ParameterName)
          End If

          If TypeOf aspParam.Value Is String Then

            ' For string types, the "LIKE" operator is used
            strWhereArgs.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                "] LIKE " & aspParam.ParameterName)

          Else

            ' For non-string types, the "=" operator is used
            strWhereArgs.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                "] = " & aspParam.ParameterName)

          End If

        Next

        ' If there are fields for the where clause, add them to the SQL statement
        If (strWhereArgs.Count > 0) Then
          strSQL &= " WHERE " & Join(strWhereArgs.ToArray, " AND ")
        End If

        ' Create a command to get all the records
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

          ' Set the command timeout
          cmdSelect.CommandTimeout = 60

          ' Add parameters to the command
          cmdSelect.Parameters.AddRange(aspParams)

          ' Create an data adapter to fill the table
          Using adpCustomer As New SqlDataAdapter(cmdSelect)

            dtCustomer = New clsDtCustomer
            adpCustomer.Fill(dtCustomer)

          End Using

        End Using

      Catch eThreadAbort As System.Threading.ThreadAbortException

        pfTrace.Exception(eThreadAbort)
        Throw

      Catch e As Exception

        pfTrace.Exception(e)
        Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data" & _
                 " from table ""Customer"": " & e.Message, e)

      End Try

      Return (dtCustomer)

    End Using

  End Function

  ''' <summary>
  ''' Uses LIKE for String values and "=" for others, then sorts. WHERE is built first and the sort
  ''' text is validated before it is appended.
  ''' </summary>
  Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtCustomer

    Using pfTrace As New TraceObject

      Dim dtCustomer As clsDtCustomer                                              ' Returns a clsDtCustomer object that contains the data from the table
      'Customer'

      Try
        Dim strSQL As String                                                         ' Temporary variable to hold the SQL for the this function
        Dim aspParam As SqlParameter                                                 ' Temporary variable to hold the current parameter in for each
        Dim strWhereArgs As New System.Collections.Generic.List(Of String)           ' Holds the list of where clauses

        ' Get base SQL command
        strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

        ' Loop over each parameter, adding it to the where clause
        For Each aspParam In aspParams

          If Not aspParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'." &
                  " Parameter: " & aspParam.ParameterName)
          End If

          If TypeOf aspParam.Value Is String Then

            ' For string types, the "LIKE" operator is used
            strWhereArgs.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) &
                "] LIKE " & aspParam.ParameterName)

          Else

            ' For non-string types, the "=" operator is used
            strWhereArgs.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) &
                "] = " & aspParam.ParameterName)

          End If

        Next

        ' If there are fields for the where clause, add them to the SQL statement
        If (strWhereArgs.Count > 0) Then
          strSQL &= " WHERE " & Join(strWhereArgs.ToArray, " AND ")
        End If

        ' Only column names with an optional direction are allowed in the sort order
        If Not IsSafeOrderBy(strOrderBy) Then
          Throw New ArgumentException("Invalid sort order: " & strOrderBy)
        End If

        ' Add the sort order
        strSQL &= " ORDER BY " & strOrderBy

        ' Create a command to get all the records
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

          ' Set the command timeout
          cmdSelect.CommandTimeout = 60

          ' Add parameters to the command
          cmdSelect.Parameters.AddRange(aspParams)

          ' Create an data adapter to fill the table
          Using adpCustomer As New SqlDataAdapter(cmdSelect)

            dtCustomer = New clsDtCustomer
            adpCustomer.Fill(dtCustomer)

          End Using

        End Using

      Catch eThreadAbort As System.Threading.ThreadAbortException

        pfTrace.Exception(eThreadAbort)
        Throw

      Catch e As Exception

        pfTrace.Exception(e)
        Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data" &
                 " from table ""Customer"": " & e.Message, e)

      End Try

      Return (dtCustomer)

    End Using

  End Function


  ''' <summary>
  ''' Returns the rows with this fldCustomerID, or an empty table rather than Nothing when none
  ''' match.
  ''' </summary>
  Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
          ByVal stTransaction As SqlTransaction, _
          ByVal lngfldCustomerID As Int64) As clsDtCustomer

    Using pfTrace As New TraceObject

      Dim dtCustomer As clsDtCustomer                                              ' Returns a clsDtCustomer object that contains the data from the table
      'Customer'

      Try

        Dim strSQL As String ' Temporary variable to hold the SQL for the this function

        ' Get base SQL command
        strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]" _
              & " WHERE [fldCustomerID] = @fldCustomerID"

        ' Create a command to get all the records
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

          ' Set the command timeout
          cmdSelect.CommandTimeout = 60

          cmdSelect.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

          ' Create an data adapter to fill the table
          Using adpCustomer As New SqlDataAdapter(cmdSelect)

            dtCustomer = New clsDtCustomer
            adpCustomer.Fill(dtCustomer)

          End Using

        End Using

      Catch eThreadAbort As System.Threading.ThreadAbortException

        pfTrace.Exception(eThreadAbort)
        Throw

      Catch e As Exception

        pfTrace.Exception(e)
        Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data" & _
                 " from table ""Customer"": " & e.Message, e)

      End Try

      Return (dtCustomer)

    End Using

  End Function

End Class
