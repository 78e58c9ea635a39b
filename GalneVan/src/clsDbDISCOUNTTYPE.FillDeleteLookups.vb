' Reads and deletes rows of the DISCOUNTTYPE table through SqlClient, and finds a row in a typed
' table that is already loaded. The Fill overloads select the four discount type columns and load
' them into the "DISCOUNTTYPE" table of the caller's DataSet. They can narrow the rows by ID or by
' a WHERE clause built from the caller's SqlParameter names, and the Sort variants add an ORDER
' BY. The Delete overloads build matching DELETE statements, either on a connection they open from
' g_strConnectionString or on a caller's connection and optional transaction.
' LookupDataRowFromTable turns the same kind of parameter list into a DataTable.Select filter, so
' one parameter set can query the database or rows in memory. Each method runs inside a
' TraceObject and wraps ordinary failures in an ApplicationException that keeps the original as
' its inner exception.
Imports System.Data.SqlClient
Imports System.Globalization

Partial Public NotInheritable Class clsDbDISCOUNTTYPE
  
#Region "Data Access Methods"


  ''' <summary>
  ''' Loads the single row whose ID matches, ordered by strOrderBy, without a transaction. Because
  ''' the command has no transaction, the connection must not hold a pending local transaction, or
  ''' SqlClient refuses to run the command.
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldDiscountTypeID As Int64)

    Using pmFunction As New modPerformance.TraceObject

      Try
        ' strOrderBy is appended verbatim after ORDER BY, so it must be a valid column list such
        ' as "[fldDiscountTypeDescription] DESC". An empty string leaves a bare ORDER BY and fails
        ' as a syntax error.
        Dim strSQL As String = _
           "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                  "[fldDiscountTypeActive], [fldDiscountTypePercentage] " & _
             "FROM [DISCOUNTTYPE] " & _
            "WHERE [fldDiscountTypeID] = @fldDiscountTypeID " & _
         "ORDER BY " & strOrderBy

        Using cmdCommand As New SqlCommand(strSQL, scConnection)
          ' The timeout is in seconds, so a query running longer than 5 seconds raises a
          ' SqlException, which is wrapped below.
          cmdCommand.CommandTimeout = 5
          ' AddWithValue infers the parameter type from the Int64 argument, giving a bigint
          ' parameter.
          cmdCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

          Using adpAdapter As New SqlDataAdapter(cmdCommand)
            ' Fill creates the DISCOUNTTYPE table in the DataSet if it is absent and appends rows
            ' to it. If the connection is closed, Fill opens it and closes it again afterwards.
            adpAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
          End Using
        End Using

      Catch exError As System.Threading.ThreadAbortException
        ' A thread abort is logged and then rethrown unchanged, so it is never wrapped like the
        ' other errors below.
        pmFunction.Exception(exError)
        Throw

      Catch exError As Exception
        pmFunction.Exception(exError)
        ' The message carries the inner error text, and exError is kept as InnerException so
        ' callers can inspect the SqlException.
        Throw New System.ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Loads every row of DISCOUNTTYPE, with no filter and no order. stTransaction may be Nothing
  ''' when the connection has no open transaction.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

    Using pmFunction As New modPerformance.TraceObject

      Try
        Const strSQL As String = _
           "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                  "[fldDiscountTypeActive], [fldDiscountTypePercentage] " & _
             "FROM [DISCOUNTTYPE]"

        ' When it is not Nothing, the transaction must belong to scConnection.
        Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5

          Using adpAdapter As New SqlDataAdapter(cmdCommand)
            adpAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
          End Using
        End Using

      Catch exError As System.Threading.ThreadAbortException
        pmFunction.Exception(exError)
        Throw

      Catch exError As Exception
        pmFunction.Exception(exError)
        Throw New System.ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Same as the unfiltered Fill, with strOrderBy appended after ORDER BY.
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

    Using pmFunction As New modPerformance.TraceObject

      Try
        ' strOrderBy goes straight into the SQL text, following the same rule as the first
        ' FillSort.
        Dim strSQL As String = _
           "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                  "[fldDiscountTypeActive], [fldDiscountTypePercentage] " & _
             "FROM [DISCOUNTTYPE] ORDER BY " & strOrderBy

        Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5

          Using adpAdapter As New SqlDataAdapter(cmdCommand)
            adpAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
          End Using
        End Using

      Catch exError As System.Threading.ThreadAbortException
        pmFunction.Exception(exError)
        Throw

      Catch exError As Exception
        pmFunction.Exception(exError)
        Throw New System.ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Loads the rows where every given column equals its parameter. Each parameter name must be "@"
  ''' followed by the column name, and an empty parameter list loads the whole table.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

    Using pmFunction As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        Dim aspWhereParams As New List(Of String)

        strSQL = _
           "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                  "[fldDiscountTypeActive], [fldDiscountTypePercentage] " & _
             "FROM [DISCOUNTTYPE]"

        ' Builds one equality test per parameter. For example, "@fldDiscountTypeActive" becomes
        ' "[fldDiscountTypeActive] = @fldDiscountTypeActive".
        For Each spParameter As SqlParameter In aspParams
          ' The name is checked before any SQL runs, so a bad name aborts the call with an
          ' ApplicationException, which is wrapped again by the generic handler below.
          If Not spParameter.ParameterName.StartsWith("@") Then
            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
          End If
          ' Trim removes "@" from both ends of the name to get the column name, which is then
          ' bracketed.
          aspWhereParams.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
        Next

        ' The tests are joined with AND, so two parameters give "WHERE [a] = @a AND [b] = @b".
        ' With no tests, the WHERE clause is left off completely.
        If aspWhereParams.Count > 0 Then strSQL &= " WHERE " & Join(aspWhereParams.ToArray, " AND ")

        Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5

          ' The same parameter objects are bound by name to the placeholders built above.
          ' SqlParameterCollection rejects a parameter that is already held by another collection,
          ' so each call needs its own parameter objects.
          cmdCommand.Parameters.AddRange(aspParams)

          Using adpAdapter As New SqlDataAdapter(cmdCommand)
            adpAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
          End Using
        End Using

      Catch exError As System.Threading.ThreadAbortException
        pmFunction.Exception(exError)
        Throw

      Catch exError As Exception
        pmFunction.Exception(exError)
        Throw New System.ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Combines the parameter filter of the Fill overload above with an ORDER BY built from
  ''' strOrderBy.
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

    Using pmFunction As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        Dim aspWhereParams As New List(Of String)

        strSQL = _
           "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                  "[fldDiscountTypeActive], [fldDiscountTypePercentage] " & _
             "FROM [DISCOUNTTYPE]"

        For Each spParameter As SqlParameter In aspParams
          If Not spParameter.ParameterName.StartsWith("@") Then
            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
          End If
          aspWhereParams.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
        Next

        If aspWhereParams.Count > 0 Then strSQL &= " WHERE " & Join(aspWhereParams.ToArray, " AND ")

        ' ORDER BY has to come after the optional WHERE clause, which is why it is appended last.
        strSQL &= " ORDER BY " & strOrderBy

        Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5

          cmdCommand.Parameters.AddRange(aspParams)

          Using adpAdapter As New SqlDataAdapter(cmdCommand)
            adpAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
          End Using
        End Using

      Catch exError As System.Threading.ThreadAbortException
        pmFunction.Exception(exError)
        Throw

      Catch exError As Exception
        pmFunction.Exception(exError)
        Throw New System.ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Like the parameter Fill, except that string values are matched with LIKE. The caller puts any
  ''' SQL wildcards, such as "%", inside the value itself.
  ''' </summary>
  Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

    Using pmFunction As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        Dim aspWhereParams As New List(Of String)

        strSQL = _
           "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                  "[fldDiscountTypeActive], [fldDiscountTypePercentage] " & _
             "FROM [DISCOUNTTYPE]"

        For Each spParameter As SqlParameter In aspParams
          If Not spParameter.ParameterName.StartsWith("@") Then
            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
          ElseIf TypeOf spParameter.Value Is String Then
            ' A string value uses LIKE. For example, "@fldDiscountTypeDescription" with the value
            ' "Staff%" matches descriptions that start with "Staff".
            aspWhereParams.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
          Else
            ' Non-string values, including DBNull, use plain equality, exactly as in Fill.
            aspWhereParams.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
          End If
        Next

        If aspWhereParams.Count > 0 Then strSQL &= " WHERE " & Join(aspWhereParams.ToArray, " AND ")

        Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5

          cmdCommand.Parameters.AddRange(aspParams)

          Using adpAdapter As New SqlDataAdapter(cmdCommand)
            adpAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
          End Using
        End Using

      Catch exError As System.Threading.ThreadAbortException
        pmFunction.Exception(exError)
        Throw

      Catch exError As Exception
        pmFunction.Exception(exError)
        Throw New System.ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Combines the LIKE filter of FillLike with an ORDER BY built from strOrderBy, which is appended
  ''' after the WHERE clause.
  ''' </summary>
  Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

    Using pmFunction As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        Dim aspWhereParams As New List(Of String)

        strSQL = _
           "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                  "[fldDiscountTypeActive], [fldDiscountTypePercentage] " & _
             "FROM [DISCOUNTTYPE]"

        For Each spParameter As SqlParameter In aspParams
          If Not spParameter.ParameterName.StartsWith("@") Then
            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
          ElseIf TypeOf spParameter.Value Is String Then
            aspWhereParams.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
          Else
            aspWhereParams.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
          End If
        Next

        If aspWhereParams.Count > 0 Then strSQL &= " WHERE " & Join(aspWhereParams.ToArray, " AND ")

        ' strOrderBy is used verbatim, so it must be valid SQL that names existing columns.
        strSQL &= " ORDER BY " & strOrderBy

        Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5

          cmdCommand.Parameters.AddRange(aspParams)

          Using adpAdapter As New SqlDataAdapter(cmdCommand)
            adpAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
          End Using
        End Using

      Catch exError As System.Threading.ThreadAbortException
        pmFunction.Exception(exError)
        Throw

      Catch exError As Exception
        pmFunction.Exception(exError)
        Throw New System.ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Loads the single row with the given ID inside the caller's transaction. If no row has that ID,
  ''' nothing is added to the DataSet.
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldDiscountTypeID As Int64)

    Using pmFunction As New modPerformance.TraceObject

      Try
        Const strSQL As String = _
           "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                  "[fldDiscountTypeActive], [fldDiscountTypePercentage] " & _
             "FROM [DISCOUNTTYPE] " & _
            "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

        Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5
          cmdCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

          Using adpAdapter As New SqlDataAdapter(cmdCommand)
            adpAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
          End Using
        End Using

      Catch exError As System.Threading.ThreadAbortException
        pmFunction.Exception(exError)
        Throw

      Catch exError As Exception
        pmFunction.Exception(exError)
        Throw New System.ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Deletes one row by ID on a short-lived connection of its own. Because no transaction is
  ''' involved, the delete commits at once.
  ''' </summary>
  Friend Shared Sub Delete(ByVal lngfldDiscountTypeID As Int64)

    Using pmPerformance As New modPerformance.TraceObject

      Try
        Const strSQL As String = _
           "DELETE FROM [DISCOUNTTYPE] " & _
            "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

        ' The connection comes from g_strConnectionString and is disposed by the Using block, even
        ' when an error occurs.
        Using cnConnection As New SqlConnection(g_strConnectionString)
          cnConnection.Open()

          Using cmdCommand As New SqlCommand(strSQL, cnConnection)
            cmdCommand.CommandTimeout = 5
            cmdCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
            ' The affected row count is discarded, so deleting an ID that does not exist completes
            ' without error.
            cmdCommand.ExecuteNonQuery()
          End Using

          cnConnection.Close()
        End Using

      Catch exError As System.Threading.ThreadAbortException
        pmPerformance.Exception(exError)
        Throw

      Catch exError As Exception
        pmPerformance.Exception(exError)
        Throw New System.ApplicationException("clsDbDISCOUNTTYPE.Delete: Error deleting data from table ""DISCOUNTTYPE"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Deletes every row matching all the given column = parameter pairs, on a connection of its own.
  ''' </summary>
  Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)

    Using pmPerformance As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        Dim aspWhereParams As New List(Of String)

        strSQL = _
           "DELETE FROM [DISCOUNTTYPE]"

        Using cnConnection As New SqlConnection(g_strConnectionString)
          cnConnection.Open()

          For Each spParameter As SqlParameter In aspParams
            If Not spParameter.ParameterName.StartsWith("@") Then
              Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
            End If
            aspWhereParams.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
          Next

          ' With no parameters the WHERE clause is left off, and the statement deletes every row
          ' in DISCOUNTTYPE.
          If aspWhereParams.Count > 0 Then strSQL &= " WHERE " & Join(aspWhereParams.ToArray, " AND ")

          Using cmdCommand As New SqlCommand(strSQL, cnConnection)
            cmdCommand.CommandTimeout = 5

            cmdCommand.Parameters.AddRange(aspParams)

            ' This runs as one statement on the new connection, with no transaction around it.
            cmdCommand.ExecuteNonQuery()
          End Using

          cnConnection.Close()
        End Using

      Catch exError As System.Threading.ThreadAbortException
        pmPerformance.Exception(exError)
        Throw

      Catch exError As Exception
        pmPerformance.Exception(exError)
        Throw New System.ApplicationException("clsDbDISCOUNTTYPE.Delete: Error deleting data from table ""DISCOUNTTYPE"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Deletes one row by ID on the caller's connection. ExecuteNonQuery requires that connection to
  ''' be open already, and this method neither opens nor closes it.
  ''' </summary>
  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal lngfldDiscountTypeID As Int64)

    Using pmPerformance As New modPerformance.TraceObject

      Try
        Const strSQL As String = _
           "DELETE FROM [DISCOUNTTYPE] " & _
            "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

        Using cmdCommand As New SqlCommand(strSQL, scConnection)
          cmdCommand.CommandTimeout = 5
          cmdCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
          ' With no transaction set, this fails if scConnection has a pending local transaction.
          cmdCommand.ExecuteNonQuery()
        End Using

      Catch exError As System.Threading.ThreadAbortException
        pmPerformance.Exception(exError)
        Throw

      Catch exError As Exception
        pmPerformance.Exception(exError)
        Throw New System.ApplicationException("clsDbDISCOUNTTYPE.Delete: Error deleting data from table ""DISCOUNTTYPE"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' The parameter-filtered delete on the caller's open connection. As with the other parameter
  ''' deletes, an empty list removes every row.
  ''' </summary>
  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

    Using pmPerformance As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        Dim aspWhereParams As New List(Of String)

        strSQL = _
           "DELETE FROM [DISCOUNTTYPE]"

        For Each spParameter As SqlParameter In aspParams
          If Not spParameter.ParameterName.StartsWith("@") Then
            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
          End If
          aspWhereParams.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
        Next

        If aspWhereParams.Count > 0 Then strSQL &= " WHERE " & Join(aspWhereParams.ToArray, " AND ")

        Using cmdCommand As New SqlCommand(strSQL, scConnection)
          cmdCommand.CommandTimeout = 5

          cmdCommand.Parameters.AddRange(aspParams)

          cmdCommand.ExecuteNonQuery()
        End Using

      Catch exError As System.Threading.ThreadAbortException
        pmPerformance.Exception(exError)
        Throw

      Catch exError As Exception
        pmPerformance.Exception(exError)
        Throw New System.ApplicationException("clsDbDISCOUNTTYPE.Delete: Error deleting data from table ""DISCOUNTTYPE"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Deletes one row by ID as part of the caller's transaction, so it takes effect only when the
  ''' caller commits.
  ''' </summary>
  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldDiscountTypeID As Int64)

    Using pmPerformance As New modPerformance.TraceObject

      Try
        Const strSQL As String = _
           "DELETE FROM [DISCOUNTTYPE] " & _
            "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

        Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5
          cmdCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
          cmdCommand.ExecuteNonQuery()
        End Using

      Catch exError As System.Threading.ThreadAbortException
        pmPerformance.Exception(exError)
        Throw

      Catch exError As Exception
        pmPerformance.Exception(exError)
        Throw New System.ApplicationException("clsDbDISCOUNTTYPE.Delete: Error deleting data from table ""DISCOUNTTYPE"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' The parameter-filtered delete inside the caller's transaction, which is the only Delete
  ''' overload that can be rolled back with related changes.
  ''' </summary>
  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

    Using pmPerformance As New modPerformance.TraceObject

      Try
        Dim strSQL As String
        Dim aspWhereParams As New List(Of String)

        strSQL = _
           "DELETE FROM [DISCOUNTTYPE]"

        For Each spParameter As SqlParameter In aspParams
          If Not spParameter.ParameterName.StartsWith("@") Then
            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
          End If
          aspWhereParams.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
        Next

        If aspWhereParams.Count > 0 Then strSQL &= " WHERE " & Join(aspWhereParams.ToArray, " AND ")

        Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5

          cmdCommand.Parameters.AddRange(aspParams)

          cmdCommand.ExecuteNonQuery()
        End Using

      Catch exError As System.Threading.ThreadAbortException
        pmPerformance.Exception(exError)
        Throw

      Catch exError As Exception
        pmPerformance.Exception(exError)
        Throw New System.ApplicationException("clsDbDISCOUNTTYPE.Delete: Error deleting data from table ""DISCOUNTTYPE"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

#End Region

#Region "Filtering Methods"

  ''' <summary>
  ''' Translates the parameters into a DataTable.Select filter expression and returns the first
  ''' matching row already in dtTable, or Nothing if none match. This method never touches the
  ''' database.
  ''' </summary>
  Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE, ByVal ParamArray aspParams() As SqlParameter) As clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE
    Using pmFunction As New modPerformance.TraceObject

      Dim aspWhereParams As New List(Of String)

      Try
        For Each spParameter As SqlParameter In aspParams

          If Not spParameter.ParameterName.StartsWith("@") Then
            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)

          ElseIf TypeOf spParameter.Value Is String Then
            ' Filter names drop only the leading "@" and are not bracketed. String values are
            ' quoted, and embedded apostrophes are doubled so the expression parses: O'Neil
            ' becomes 'O''Neil'.
            aspWhereParams.Add(spParameter.ParameterName.Substring(1) & " = '" & CStr(spParameter.Value).Replace("'", "''") & "'")

          ElseIf TypeOf spParameter.Value Is Boolean Then
            ' CStr of a Boolean gives True or False, which the expression parser accepts as
            ' literals, for example "fldDiscountTypeActive = True".
            aspWhereParams.Add(spParameter.ParameterName.Substring(1) & " = " & CStr(CBool(spParameter.Value)))

          ElseIf TypeOf spParameter.Value Is Date Then
            ' Dates are wrapped in # delimiters and formatted with the invariant culture, so the
            ' filter does not depend on the machine's regional settings.
            aspWhereParams.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParameter.ParameterName.Substring(1) & " = #{0}#", spParameter.Value))

          ElseIf IsNumeric(spParameter.Value) Then
            ' Strings and dates were handled above, so this branch catches numeric types.
            ' Invariant formatting keeps the decimal point, so 12.5 gives
            ' "fldDiscountTypePercentage = 12.5" under any culture.
            aspWhereParams.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParameter.ParameterName.Substring(1) & " = {0}", spParameter.Value))

          ElseIf TypeOf spParameter.Value Is Guid Then
            ' A Guid is compared as a quoted string in its default ToString format.
            aspWhereParams.Add(spParameter.ParameterName.Substring(1) & " = '" & spParameter.Value.ToString & "'")

          Else
            ' Unsupported types, including DBNull, end up here. A value of Nothing also reaches
            ' this branch and fails on GetType, which then surfaces as the wrapped error below.
            Throw New System.ApplicationException("Cannot select by data type '" & spParameter.Value.GetType().ToString & "' on field [" & spParameter.ParameterName.Substring(1) & "]")
          End If
        Next

        ' The conditions are joined with AND. An empty parameter list gives an empty filter, which
        ' Select treats as "all rows". DirectCast requires the returned array to be of the typed
        ' row type.
        Dim adrTable As clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE() = DirectCast(dtTable.Select(String.Join(" AND ", aspWhereParams.ToArray)), clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE())

        ' When several rows match, only the first in Select's order is returned. When none match,
        ' the result is Nothing rather than an exception.
        If adrTable Is Nothing OrElse adrTable.Length = 0 Then
          Return Nothing
        Else
          Return adrTable(0)
        End If

      Catch exError As System.Threading.ThreadAbortException
        ' Unlike the data access methods, a thread abort here is rethrown without being reported
        ' to the TraceObject.
        Throw
      Catch exError As Exception
        pmFunction.Exception(exError)
        Throw New System.ApplicationException("clsDbDISCOUNTTYPE.LookupDataRowFromTable: Error filtering data in table ""DISCOUNTTYPE"": " & exError.Message, exError)
      End Try
    End Using

  End Function

#End Region

End Class
