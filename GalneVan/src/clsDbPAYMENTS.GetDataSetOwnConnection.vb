' Reads rows of the PAYMENTS table into typed data tables (clsDtPAYMENTS) or typed data sets
' (clsDsPAYMENTS). Each call opens its own SqlConnection from g_strConnectionString, runs one
' SELECT through a SqlDataAdapter and closes the connection before returning. The filtered
' variants turn each SqlParameter's name into a column comparison, join these with AND, and then
' bind the same parameter objects to the command; the Like variants use LIKE instead of = for
' string values. The Sort variants pass the caller's ORDER BY text through ValidateOrderBy before
' appending it, because a sort clause cannot be sent as a parameter. Every method traces failures
' through a TraceObject, rethrows ThreadAbortException unchanged and wraps any other exception in
' an ApplicationException.
Imports System.Text.RegularExpressions

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPAYMENTS

#Region "Methods"

#Region "GetDataTable"

  ''' <summary>
  ''' Get a datatable based on parameters. If no parameter do a full fetch
  ''' </summary>
  Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtPAYMENTS
    ' The trace object spans the whole call, including the Return, so it is disposed on both the
    ' success path and the failure path.
    Using objTrace As New TraceObject
      ' Only assigned inside the connection block; if anything fails before that point, both Catch
      ' blocks rethrow, so the Return below never sees an unassigned table.
      Dim dtData As clsDtPAYMENTS
      Try
        'Create the where part of the queries string
        Dim strWhere As String
        Dim lstWhere As New List(Of String)

        'Build the command string
        Dim strCommand As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
        ' Each parameter name is used both as the column name and as the placeholder:
        ' "@fldPaymentActive" becomes "[fldPaymentActive] = @fldPaymentActive". A name that is not
        ' a PAYMENTS column only fails when the server runs the query, and that error is wrapped
        ' like any other.
        For Each parameter As SqlParameter In aspParams
          ' This check runs before any SQL is sent. Because it throws inside the Try, the general
          ' Catch below wraps it, so callers find this message nested inside another
          ' ApplicationException.
          If Not parameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
          Else
            ' Trim removes "@" from both ends of the name, leaving the bare column name for the
            ' bracketed identifier.
            lstWhere.Add("[" & parameter.ParameterName.Trim("@"c) & "] = " & parameter.ParameterName)
          End If
        Next

        'Execute command
        If lstWhere.Count > 0 Then
          ' With @fldPaymentActive and @fldPaymentProcess this yields "[fldPaymentActive] =
          ' @fldPaymentActive AND [fldPaymentProcess] = @fldPaymentProcess". An empty ParamArray
          ' leaves no WHERE clause, which fetches the whole table.
          strWhere = Join(lstWhere.ToArray, " AND ")
          strCommand += " WHERE " & strWhere
        End If
        ' A new connection is opened for each call; nothing is shared between calls apart from the
        ' connection string.
        Using conDatabase As New SqlConnection(g_strConnectionString)
          conDatabase.Open()
          Using cmdDatabase As New SqlCommand(strCommand, conDatabase)
            ' The timeout is in seconds, so a query running longer than 5 seconds fails and
            ' reaches the caller wrapped in an ApplicationException.
            cmdDatabase.CommandTimeout = 5
            ' The caller's own SqlParameter objects are added to this command. ADO.NET refuses to
            ' add a parameter that already belongs to another command's collection, so each call
            ' needs freshly created parameters.
            cmdDatabase.Parameters.AddRange(aspParams)
            Using adpDataAdapter As New SqlDataAdapter(cmdDatabase)
              dtData = New clsDtPAYMENTS
              ' When no row matches, Fill leaves the new table empty. The result is an empty
              ' table, not Nothing.
              adpDataAdapter.Fill(dtData)
            End Using
          End Using
          conDatabase.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw

      Catch ex As Exception
        objTrace.Exception(ex)
        ' Keeps the original exception as InnerException and copies its message into the outer
        ' message, so both are visible in a single log line.
        Throw New ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

      End Try
      Return dtData
    End Using
  End Function

  ''' <summary>
  ''' Get Data Table based on parameters + sort order
  ''' </summary>
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPAYMENTS
    Using objTrace As New TraceObject
      Dim dtData As clsDtPAYMENTS
      Try
        'Create the where part of the queries string
        Dim strWhere As String
        Dim lstWhere As New List(Of String)

        'Build the command string
        Dim strCommand As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
        ' Builds the same equality filter as the unsorted GetDataTable, including the "@" check
        ' and the AND join.
        For Each parameter As SqlParameter In aspParams
          If Not parameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
          Else
            lstWhere.Add("[" & parameter.ParameterName.Trim("@"c) & "] = " & parameter.ParameterName)
          End If
        Next

        If lstWhere.Count > 0 Then
          strWhere = Join(lstWhere.ToArray, " AND ")
          strCommand += " WHERE " & strWhere
        End If

        'Append order
        ValidateOrderBy(strOrderBy)
        ' Runs only after ValidateOrderBy has accepted the text. For example,
        ' "fldPaymentDescription DESC, fldPaymentID" gives "... ORDER BY fldPaymentDescription
        ' DESC, fldPaymentID". A rejected sort order is wrapped by the general Catch like any
        ' other error.
        strCommand += " ORDER BY " & strOrderBy

        Using conDatabase As New SqlConnection(g_strConnectionString)
          conDatabase.Open()
          Using cmdDatabase As New SqlCommand(strCommand, conDatabase)
            cmdDatabase.CommandTimeout = 5
            ' The ORDER BY text is part of the command string itself; only the WHERE values travel
            ' as parameters.
            cmdDatabase.Parameters.AddRange(aspParams)
            Using adpDataAdapter As New SqlDataAdapter(cmdDatabase)
              dtData = New clsDtPAYMENTS
              adpDataAdapter.Fill(dtData)
            End Using
          End Using
          conDatabase.Close()
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw

      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

      End Try
      Return dtData
    End Using
  End Function

  ''' <summary>
  ''' Returns a datatable based on parameters. If no parameter do a full fetch.
  ''' Use the LIKE operator for strings
  ''' </summary>
  Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtPAYMENTS
    Using objTrace As New TraceObject
      Dim dtData As clsDtPAYMENTS
      Try
        'Create the where part of the queries string
        Dim strWhere As String
        Dim lstWhere As New List(Of String)

        'Build the command string
        Dim strCommand As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
        ' The choice between LIKE and = depends on the runtime type of each parameter's Value, not
        ' on its SqlDbType.
        For Each parameter As SqlParameter In aspParams
          If Not parameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
          ElseIf TypeOf (parameter.Value) Is String Then
            ' Wildcards must already be in the value: "Card%" matches descriptions that start with
            ' "Card", while a value without % or _ matches only that exact text.
            lstWhere.Add("[" & parameter.ParameterName.Trim("@"c) & "] LIKE " & parameter.ParameterName)
          Else
            ' Values that are not strings, such as numbers, Booleans, Nothing or DBNull, fall
            ' through to an equality comparison.
            lstWhere.Add("[" & parameter.ParameterName.Trim("@"c) & "] = " & parameter.ParameterName)
          End If
        Next

        'Execute command
        If lstWhere.Count > 0 Then
          strWhere = Join(lstWhere.ToArray, " AND ")
          ' Example: a string @fldPaymentDescription and an integer @fldPaymentID give
          ' "[fldPaymentDescription] LIKE @fldPaymentDescription AND [fldPaymentID] =
          ' @fldPaymentID".
          strCommand += " WHERE " & strWhere
        End If
        Using conDatabase As New SqlConnection(g_strConnectionString)
          conDatabase.Open()
          Using cmdDatabase As New SqlCommand(strCommand, conDatabase)
            cmdDatabase.CommandTimeout = 5
            cmdDatabase.Parameters.AddRange(aspParams)
            Using adpDataAdapter As New SqlDataAdapter(cmdDatabase)
              dtData = New clsDtPAYMENTS
              adpDataAdapter.Fill(dtData)
            End Using
          End Using
          conDatabase.Close()
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw

      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

      End Try
      Return dtData
    End Using
  End Function

  ''' <summary>
  ''' Returns a datatable based on parameters + sort order.
  ''' Use the LIKE operator for strings
  ''' </summary>
  Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPAYMENTS
    Using objTrace As New TraceObject
      Dim dtData As clsDtPAYMENTS
      Try
        'Create the where part of the queries string
        Dim strWhere As String
        Dim lstWhere As New List(Of String)

        'Build the command string
        Dim strCommand As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
        ' Same LIKE-or-equals filter as GetDataTableLike, followed by a validated ORDER BY.
        For Each parameter As SqlParameter In aspParams
          If Not parameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
          ElseIf TypeOf (parameter.Value) Is String Then
            lstWhere.Add("[" & parameter.ParameterName.Trim("@"c) & "] LIKE " & parameter.ParameterName)
          Else
            lstWhere.Add("[" & parameter.ParameterName.Trim("@"c) & "] = " & parameter.ParameterName)
          End If
        Next

        'Execute command
        If lstWhere.Count > 0 Then
          strWhere = Join(lstWhere.ToArray, " AND ")
          strCommand += " WHERE " & strWhere
        End If

        'Append order
        ValidateOrderBy(strOrderBy)
        ' Appended after the WHERE clause, so the sort applies to the filtered rows only.
        strCommand += " ORDER BY " & strOrderBy

        Using conDatabase As New SqlConnection(g_strConnectionString)
          conDatabase.Open()
          Using cmdDatabase As New SqlCommand(strCommand, conDatabase)
            cmdDatabase.CommandTimeout = 5
            cmdDatabase.Parameters.AddRange(aspParams)
            Using adpDataAdapter As New SqlDataAdapter(cmdDatabase)
              dtData = New clsDtPAYMENTS
              adpDataAdapter.Fill(dtData)
            End Using
          End Using
          conDatabase.Close()
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw

      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

      End Try
      Return dtData
    End Using
  End Function

#End Region

#Region "Custom queries"

  ''' <summary>
  ''' Returns a datatable based on primary keys 
  ''' </summary>
  Friend Shared Function GetDataTable( _
              ByVal lngfldPaymentID As Long) As clsDtPAYMENTS
    ' Overload for a single key value: the SQL text is fixed, and no caller-supplied name reaches
    ' the command string.
    Using objTrace As New TraceObject
      Dim dtData As clsDtPAYMENTS
      Try
        'Build the command string
        Dim strCommand As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] " & _
            "FROM [PAYMENTS] " & _
            "WHERE [fldPaymentID] = @fldPaymentID"

        'Execute command
        Using conDatabase As New SqlConnection(g_strConnectionString)
          conDatabase.Open()
          Using cmdDatabase As New SqlCommand(strCommand, conDatabase)
            cmdDatabase.CommandTimeout = 5
            ' AddWithValue infers the parameter type from the Long argument. The result holds the
            ' rows whose fldPaymentID equals it, or is empty when there are none.
            cmdDatabase.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
            Using adpDataAdapter As New SqlDataAdapter(cmdDatabase)
              dtData = New clsDtPAYMENTS
              adpDataAdapter.Fill(dtData)
            End Using
          End Using
          conDatabase.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw

      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

      End Try
      Return dtData
    End Using
  End Function

  ''' <summary>Returns a datatable based on primary keys + sort order</summary>
  Friend Shared Function GetDataTableSort( _
              ByVal strOrderBy As String, _
              ByVal lngfldPaymentID As Long) As clsDtPAYMENTS
    Using objTrace As New TraceObject
      Dim dtData As clsDtPAYMENTS
      Try
        ' Validated before the command string is built, so an invalid sort fails before any
        ' connection is opened.
        ValidateOrderBy(strOrderBy)

        'Build the command string
        Dim strCommand As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] " & _
            "FROM [PAYMENTS] " & _
            "WHERE [fldPaymentID] = @fldPaymentID" & _
            " ORDER BY " & strOrderBy

        'Execute command
        Using conDatabase As New SqlConnection(g_strConnectionString)
          conDatabase.Open()
          Using cmdDatabase As New SqlCommand(strCommand, conDatabase)
            cmdDatabase.CommandTimeout = 5
            ' The key is bound as a parameter; only the validated sort text is concatenated into
            ' the SQL.
            cmdDatabase.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
            Using adpDataAdapter As New SqlDataAdapter(cmdDatabase)
              dtData = New clsDtPAYMENTS
              adpDataAdapter.Fill(dtData)
            End Using
          End Using
          conDatabase.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw

      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

      End Try
      Return dtData
    End Using
  End Function

#End Region

#Region "GetDataSet"

  ''' <summary>Returns a dataset with all rows</summary>
  Friend Shared Function GetDataSet() As clsDsPAYMENTS
    ' Returns a typed data set instead of a data table; the query has no filter and no parameters.
    Using objTrace As New TraceObject
      Dim dsData As clsDsPAYMENTS
      Try
        'Build the command string
        Dim strCommand As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

        'Execute command
        Using conDatabase As New SqlConnection(g_strConnectionString)
          conDatabase.Open()
          Using cmdDatabase As New SqlCommand(strCommand, conDatabase)
            cmdDatabase.CommandTimeout = 5
            Using adpDataAdapter As New SqlDataAdapter(cmdDatabase)
              dsData = New clsDsPAYMENTS
              ' Fill loads the rows into the data set's table named "PAYMENTS". If the typed set
              ' has no such table, the adapter creates one under that name.
              adpDataAdapter.Fill(dsData, "PAYMENTS")
            End Using
          End Using
          conDatabase.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw

      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

      End Try
      Return dsData
    End Using
  End Function

  ''' <summary>Returns a dataset with all rows + sort order</summary>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPAYMENTS
    Using objTrace As New TraceObject
      Dim dsData As clsDsPAYMENTS
      Try
        ' Same check as in the other Sort variants; a Nothing sort order also ends up wrapped in
        ' an ApplicationException, because Regex.IsMatch rejects a null input.
        ValidateOrderBy(strOrderBy)

        'Build the command string
        Dim strCommand As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] ORDER BY " & strOrderBy

        'Execute command
        Using conDatabase As New SqlConnection(g_strConnectionString)
          conDatabase.Open()
          Using cmdDatabase As New SqlCommand(strCommand, conDatabase)
            cmdDatabase.CommandTimeout = 5
            Using adpDataAdapter As New SqlDataAdapter(cmdDatabase)
              dsData = New clsDsPAYMENTS
              adpDataAdapter.Fill(dsData, "PAYMENTS")
            End Using
          End Using
          conDatabase.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw

      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

      End Try
      Return dsData
    End Using
  End Function

  ''' <summary>
  ''' Returns a dataset based on parameters. If no parameter do a full fetch
  ''' </summary>
  Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsPAYMENTS
    Using objTrace As New TraceObject
      Dim dsData As clsDsPAYMENTS
      Try
        'Create the where part of the queries string
        Dim strWhere As String
        Dim lstWhere As New List(Of String)

        'Build the command string
        Dim strCommand As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
        ' The same equality-filter construction as GetDataTable, but the rows are loaded into a
        ' data set.
        For Each parameter As SqlParameter In aspParams
          If Not parameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
          Else
            lstWhere.Add("[" & parameter.ParameterName.Trim("@"c) & "] = " & parameter.ParameterName)
          End If
        Next

        'Execute command
        If lstWhere.Count > 0 Then
          strWhere = Join(lstWhere.ToArray, " AND ")
          strCommand += " WHERE " & strWhere
        End If
        Using conDatabase As New SqlConnection(g_strConnectionString)
          conDatabase.Open()
          Using cmdDatabase As New SqlCommand(strCommand, conDatabase)
            cmdDatabase.CommandTimeout = 5
            cmdDatabase.Parameters.AddRange(aspParams)
            Using adpDataAdapter As New SqlDataAdapter(cmdDatabase)
              dsData = New clsDsPAYMENTS
              ' The data set version of the filtered fetch; an empty ParamArray gives the full
              ' table, the same result as GetDataSet().
              adpDataAdapter.Fill(dsData, "PAYMENTS")
            End Using
          End Using
          conDatabase.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw

      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

      End Try
      Return dsData
    End Using
  End Function

  ''' <summary>
  ''' Returns a dataset based on parameters + sort order
  ''' </summary>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPAYMENTS
    Using objTrace As New TraceObject
      Dim dsData As clsDsPAYMENTS
      Try
        'Create the where part of the queries string
        Dim strWhere As String
        Dim lstWhere As New List(Of String)

        'Build the command string
        Dim strCommand As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
        ' Filter construction matches GetDataSet; the sort text is added after the WHERE clause
        ' below.
        For Each parameter As SqlParameter In aspParams
          If Not parameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
          Else
            lstWhere.Add("[" & parameter.ParameterName.Trim("@"c) & "] = " & parameter.ParameterName)
          End If
        Next

        'Execute command
        If lstWhere.Count > 0 Then
          strWhere = Join(lstWhere.ToArray, " AND ")
          strCommand += " WHERE " & strWhere
        End If

        'Append order
        ValidateOrderBy(strOrderBy)
        ' Example: with @fldPaymentActive and "fldPaymentID DESC", the command ends with "WHERE
        ' [fldPaymentActive] = @fldPaymentActive ORDER BY fldPaymentID DESC".
        strCommand += " ORDER BY " & strOrderBy

        Using conDatabase As New SqlConnection(g_strConnectionString)
          conDatabase.Open()
          Using cmdDatabase As New SqlCommand(strCommand, conDatabase)
            cmdDatabase.CommandTimeout = 5
            cmdDatabase.Parameters.AddRange(aspParams)
            Using adpDataAdapter As New SqlDataAdapter(cmdDatabase)
              dsData = New clsDsPAYMENTS
              adpDataAdapter.Fill(dsData, "PAYMENTS")
            End Using
          End Using
          conDatabase.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw

      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

      End Try
      Return dsData
    End Using
  End Function

  ''' <summary>
  ''' Returns a dataset based on parameters. If no parameter do a full fetch.
  ''' Use the LIKE operator for strings
  ''' </summary>
  Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsPAYMENTS
    Using objTrace As New TraceObject
      Dim dsData As clsDsPAYMENTS
      Try
        'Create the where part of the queries string
        Dim strWhere As String
        Dim lstWhere As New List(Of String)

        'Build the command string
        Dim strCommand As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
        ' String values become LIKE comparisons and all other values become = comparisons, as in
        ' GetDataTableLike.
        For Each parameter As SqlParameter In aspParams
          If Not parameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
          ElseIf TypeOf (parameter.Value) Is String Then
            lstWhere.Add("[" & parameter.ParameterName.Trim("@"c) & "] LIKE " & parameter.ParameterName)
          Else
            lstWhere.Add("[" & parameter.ParameterName.Trim("@"c) & "] = " & parameter.ParameterName)
          End If
        Next

        'Execute command
        If lstWhere.Count > 0 Then
          strWhere = Join(lstWhere.ToArray, " AND ")
          strCommand += " WHERE " & strWhere
        End If
        Using conDatabase As New SqlConnection(g_strConnectionString)
          conDatabase.Open()
          Using cmdDatabase As New SqlCommand(strCommand, conDatabase)
            cmdDatabase.CommandTimeout = 5
            cmdDatabase.Parameters.AddRange(aspParams)
            Using adpDataAdapter As New SqlDataAdapter(cmdDatabase)
              dsData = New clsDsPAYMENTS
              ' Rows are loaded into the "PAYMENTS" table of the data set, the same target the
              ' other data set methods use.
              adpDataAdapter.Fill(dsData, "PAYMENTS")
            End Using
          End Using
          conDatabase.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw

      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

      End Try
      Return dsData
    End Using
  End Function

  ''' <summary>
  ''' Returns a dataset based on parameters + sort order.
  ''' Use the LIKE operator for strings
  ''' </summary>
  Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPAYMENTS
    Using objTrace As New TraceObject
      Dim dsData As clsDsPAYMENTS
      Try
        'Create the where part of the queries string
        Dim strWhere As String
        Dim lstWhere As New List(Of String)

        'Build the command string
        Dim strCommand As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
        ' LIKE-or-equals filter plus a validated ORDER BY, the data set counterpart of
        ' GetDataTableLikeSort.
        For Each parameter As SqlParameter In aspParams
          If Not parameter.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
          ElseIf TypeOf (parameter.Value) Is String Then
            lstWhere.Add("[" & parameter.ParameterName.Trim("@"c) & "] LIKE " & parameter.ParameterName)
          Else
            lstWhere.Add("[" & parameter.ParameterName.Trim("@"c) & "] = " & parameter.ParameterName)
          End If
        Next

        'Execute command
        If lstWhere.Count > 0 Then
          strWhere = Join(lstWhere.ToArray, " AND ")
          strCommand += " WHERE " & strWhere
        End If

        'Append order
        ValidateOrderBy(strOrderBy)
        ' Validation comes first; if the text is rejected, no connection is opened.
        strCommand += " ORDER BY " & strOrderBy

        Using conDatabase As New SqlConnection(g_strConnectionString)
          conDatabase.Open()
          Using cmdDatabase As New SqlCommand(strCommand, conDatabase)
            cmdDatabase.CommandTimeout = 5
            cmdDatabase.Parameters.AddRange(aspParams)
            Using adpDataAdapter As New SqlDataAdapter(cmdDatabase)
              dsData = New clsDsPAYMENTS
              adpDataAdapter.Fill(dsData, "PAYMENTS")
            End Using
          End Using
          conDatabase.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw

      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

      End Try
      Return dsData
    End Using
  End Function

  ''' <summary>Returns a dataset based on primary keys</summary>
  Friend Shared Function GetDataSet(ByVal lngfldPaymentID As Long) As clsDsPAYMENTS
    ' Key lookup that returns a data set; like the table overload, it binds the Long key with
    ' AddWithValue.
    Using objTrace As New TraceObject
      Dim dsData As clsDsPAYMENTS
      Try
        'Build the command string
        Dim strCommand As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] " & _
            "FROM [PAYMENTS] " & _
            "WHERE [fldPaymentID] = @fldPaymentID"

        'Execute command
        Using conDatabase As New SqlConnection(g_strConnectionString)
          conDatabase.Open()
          Using cmdDatabase As New SqlCommand(strCommand, conDatabase)
            cmdDatabase.CommandTimeout = 5
            cmdDatabase.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
            Using adpDataAdapter As New SqlDataAdapter(cmdDatabase)
              dsData = New clsDsPAYMENTS
              ' An unknown key yields a data set whose PAYMENTS table has no rows.
              adpDataAdapter.Fill(dsData, "PAYMENTS")
            End Using
          End Using
          conDatabase.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw

      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

      End Try
      Return dsData
    End Using
  End Function

#End Region

  ''' <summary>
  ''' Accepts only a list of column names, each with an optional ASC or DESC
  ''' </summary>
  Private Shared Sub ValidateOrderBy(ByVal strOrderBy As String)
    ' The pattern accepts one or more comma-separated items. Each item is an identifier made of
    ' word characters, optionally bracketed and optionally prefixed by "qualifier.", followed by
    ' an optional ASC or DESC in any letter case. "[fldPaymentID] desc, fldPaymentDescription"
    ' passes. Text containing semicolons, parentheses, quotes, spaces inside brackets, or two
    ' words without ASC or DESC between them fails, and so does an empty string.
    If Not Regex.IsMatch(strOrderBy, "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
      ' This exception is thrown inside the caller's Try block, so it reaches the caller wrapped
      ' by that method's general Catch.
      Throw New ApplicationException("Invalid sort order: " & strOrderBy)
    End If
  End Sub

#End Region

End Class
