' Reads rows of the PosTillCounts table into the typed set, table and row classes
' clsDsPosTillCounts, clsDtPosTillCounts and clsDrPosTillCounts. The methods that return a data
' set open and dispose their own connection from g_strConnectionString. The DataRow and DataTable
' methods run on a connection that the caller supplies and keeps. Filters come either from a
' TillCountID argument bound as @TillCountID or from SqlParameter lists, where each name minus its
' '@' is used as a column name and the conditions are joined with AND; the Like variants compare
' String values with LIKE instead of =. Sort variants append caller-supplied ORDER BY text, and
' every method wraps failures in an ApplicationException holding the original, except thread
' aborts, which are rethrown unchanged.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbPosTillCounts

#Region "Public Methods"

    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTillCounts

        ' The trace object spans the whole method, including the Return, and is disposed whether
        ' the method returns normally or throws.
        Using objTrace As New TraceObject
            ' Declared outside the Try so that the Return after End Try can reach it.
            Dim dsPosTillCounts As clsDsPosTillCounts

            Try
                Dim strSQL As String
                Dim aList As New List(Of String)
                ' The same column list is repeated in every query in this class, so a column added
                ' to or renamed in the table must be changed in each query string.
                strSQL = _
                "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                "FROM [PosTillCounts]"
                ' Each parameter adds one condition, and its name also serves as the column name.
                ' A parameter must therefore be named after a PosTillCounts column; a name that
                ' matches no column makes the query fail when it runs, and that failure surfaces
                ' as the wrapped ApplicationException below.
                For Each spParam As SqlParameter In aspParams
                    ' The '@' check runs before any SQL is sent, so a parameter named
                    ' "DenominationID" without the prefix stops the whole call; the general Catch
                    ' below then wraps that ApplicationException in a second one.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only values whose runtime type is String get LIKE; numbers, dates and
                    ' DBNull.Value get =. LIKE treats the value as a pattern, so the caller puts
                    ' wildcards such as % or _ inside the value itself.
                    If TypeOf spParam.Value Is String Then
                        ' Trim removes '@' from both ends of the name, turning "@Value" into the
                        ' bracketed column [Value], while the placeholder keeps its prefix.
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' An empty list leaves the query without a WHERE clause, and conditions are always
                ' combined with AND, never OR. The ORDER BY text that follows is inserted
                ' verbatim, so it must be valid SQL over these columns. When it is empty or
                ' Nothing, ORDER BY (SELECT NULL) keeps the statement valid without imposing any
                ' row order.
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray(), " AND ")
                End If
                'Add the order by
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' The Using block releases the connection even when Open or Fill throws.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' The query gets sixty seconds, instead of the SqlCommand default of
                        ' thirty, before it is abandoned with a timeout error.
                        scCommand.CommandTimeout = 60
                        ' The caller's parameter objects are bound as they are, with whatever type
                        ' and size the caller set. Their names match the placeholders built in the
                        ' loop above because the placeholders were taken from those names.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' A fresh data set is created for each call, so rows from earlier
                            ' calls are never mixed into the result.
                            dsPosTillCounts = New clsDsPosTillCounts()
                            ' Rows are loaded into the table named PosTillCounts within the new
                            ' data set; Fill creates that table in the set if it is not already
                            ' there.
                            sdaAdapter.Fill(dsPosTillCounts, "PosTillCounts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' Thread aborts are caught first and rethrown as they are, so they are logged but
                ' not wrapped. This Catch must come before the general one, which would otherwise
                ' take them.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Any other failure, including the missing-'@' exception thrown above, becomes an
                ' ApplicationException. Its message prefixes the original message, and its
                ' InnerException holds the original.
                Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try

            ' This line is reached only when the Try block completed, because every failure path
            ' throws, so the data set has been assigned by this point.
            Return (dsPosTillCounts)
        End Using

    End Function

    ' ************************************************************************
    ' Return a populated DataSet filtered by primary key all fields
    ' ************************************************************************
    Friend Shared Function GetDataSet(ByVal intTillCountID As Integer) As clsDsPosTillCounts

        Using objTrace As New TraceObject
            Dim dsPosTillCounts As clsDsPosTillCounts

            Try
                Dim strSQL As String
                ' The TillCountID is always sent as a parameter, never spliced into the text. When
                ' no row matches, the data set comes back with an empty PosTillCounts table rather
                ' than Nothing.
                strSQL = _
                "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
             "FROM [PosTillCounts] " & _
             "WHERE [TillCountID] = @TillCountID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        With scCommand.Parameters
                            ' AddWithValue infers the SQL type from the Integer argument,
                            ' producing an int parameter whose name matches the @TillCountID
                            ' placeholder in the WHERE clause.
                            .AddWithValue("@TillCountID", intTillCountID)
                        End With
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsPosTillCounts = New clsDsPosTillCounts()
                            sdaAdapter.Fill(dsPosTillCounts, "PosTillCounts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try

            Return (dsPosTillCounts)
        End Using

    End Function


    ''' <summary>
    ''' Same query as GetDataSet(Integer) with strOrderBy appended after the WHERE. The same rule
    ''' holds: strOrderBy must be a valid sort list.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal intTillCountID As Integer) As clsDsPosTillCounts

        Using objTrace As New TraceObject
            Dim dsPosTillCounts As clsDsPosTillCounts

            Try
                Dim strSQL As String
                ' The sort text is appended after this fixed WHERE clause. With an empty or
                ' Nothing strOrderBy, ORDER BY (SELECT NULL) stands in, and the call returns the
                ' same rows as GetDataSet(intTillCountID).
                strSQL = _
                "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
             "FROM [PosTillCounts] " & _
             "WHERE [TillCountID] = @TillCountID"
                'Add the order by
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        With scCommand.Parameters
                            .AddWithValue("@TillCountID", intTillCountID)
                        End With
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsPosTillCounts = New clsDsPosTillCounts()
                            sdaAdapter.Fill(dsPosTillCounts, "PosTillCounts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try

            Return (dsPosTillCounts)
        End Using

    End Function

    ' ************************************************************************
    ' Return a populated DataSet filtered by primary key all fields
    ' ************************************************************************
    Friend Shared Function GetRecord(ByVal intTillCountID As Integer) As clsDsPosTillCounts

        Using objTrace As New TraceObject
            Dim dsPosTillCounts As clsDsPosTillCounts

            Try
                Dim strSQL As String
                ' Runs the same query, binding and fill as GetDataSet(Integer); only the method
                ' name in the wrapped error message differs, so either method serves a lookup by
                ' TillCountID.
                strSQL = _
                "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
             "FROM [PosTillCounts] " & _
             "WHERE [TillCountID] = @TillCountID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        With scCommand.Parameters
                            .AddWithValue("@TillCountID", intTillCountID)
                        End With
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsPosTillCounts = New clsDsPosTillCounts()
                            sdaAdapter.Fill(dsPosTillCounts, "PosTillCounts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetRecord: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try

            Return (dsPosTillCounts)
        End Using

    End Function

    ' ************************************************************************
    ' Return a populated DataSet filtered by user defined parameters
    ' ************************************************************************
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTillCounts

        Using objTrace As New TraceObject
            Dim dsPosTillCounts As clsDsPosTillCounts

            Try
                Dim strSQL As String
                Dim aList As New List(Of String)
                strSQL = _
                "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                "FROM [PosTillCounts]"
                ' Unlike the Like variants, every parameter here becomes an equality test whatever
                ' its type. A String value such as "1%" is therefore compared literally, wildcard
                ' characters included.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray(), " AND ")
                End If
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsPosTillCounts = New clsDsPosTillCounts()
                            sdaAdapter.Fill(dsPosTillCounts, "PosTillCounts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetRecord: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try

            Return (dsPosTillCounts)
        End Using

    End Function


    ' ************************************************************************
    ' Return a populated DataSet filtered by user defined parameters
    ' ************************************************************************
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTillCounts

        Using objTrace As New TraceObject
            Dim dsPosTillCounts As clsDsPosTillCounts

            Try
                Dim strSQL As String
                Dim aList As New List(Of String)
                strSQL = _
                "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                "FROM [PosTillCounts]"
                ' Conditions are built the same way as in GetDataSetLikeSort but without a sort:
                ' String values use LIKE, and all other values use =.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray(), " AND ")
                End If
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsPosTillCounts = New clsDsPosTillCounts()
                            sdaAdapter.Fill(dsPosTillCounts, "PosTillCounts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetRecord: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try

            Return (dsPosTillCounts)
        End Using

    End Function

#Region " Get - DataRow "

    ' ************************************************************************
    ' Return "PosTillCounts" DataRow
    ' ************************************************************************
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPosTillCounts

        Using objTrace As New TraceObject
            Dim drPosTillCounts As clsDrPosTillCounts = Nothing
            Try
                Dim strSQL As String = _
                "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                "FROM [PosTillCounts]"
                ' The command runs on the caller's connection, which this method does not open or
                ' close itself. SqlDataAdapter.Fill opens a closed connection for the call and
                ' closes it again, and leaves an already open connection open.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' The rows go into a new typed table created for this call, and its first
                        ' row is handed back as the typed row class.
                        Using dtPosTillCounts As clsDtPosTillCounts = New clsDtPosTillCounts()
                            sdaAdapter.Fill(dtPosTillCounts)
                            ' Only the first row read is kept. With no WHERE or ORDER BY, which
                            ' row comes first is up to the server. An empty table leaves the
                            ' result as Nothing, so callers must check for Nothing before using
                            ' the row.
                            If dtPosTillCounts.Rows.Count > 0 Then
                                drPosTillCounts = dtPosTillCounts.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataRow: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try

            Return (drPosTillCounts)
        End Using

    End Function

    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection _
            , ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDrPosTillCounts

        Using objTrace As New TraceObject
            Dim drPosTillCounts As clsDrPosTillCounts = Nothing

            Try
                Dim strSQL As String
                Dim aList As New List(Of String)
                strSQL = _
                "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                "FROM [PosTillCounts]"
                ' Conditions are built exactly as in GetRecord(ParamArray): equality for every
                ' value, AND between conditions, and no WHERE clause when no parameters are given.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray(), " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtPosTillCounts As clsDtPosTillCounts = New clsDtPosTillCounts()
                            sdaAdapter.Fill(dtPosTillCounts)
                            ' When several rows satisfy the conditions, only the first one is
                            ' returned and the rest are discarded; zero matches give Nothing.
                            If dtPosTillCounts.Rows.Count > 0 Then
                                drPosTillCounts = dtPosTillCounts.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataRow: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try

            Return (drPosTillCounts)
        End Using

    End Function


    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection _
            , ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDrPosTillCounts

        Using objTrace As New TraceObject
            Dim drPosTillCounts As clsDrPosTillCounts = Nothing

            Try
                Dim strSQL As String
                Dim aList As New List(Of String)
                strSQL = _
                "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                "FROM [PosTillCounts]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values become LIKE patterns here, so a pattern that matches many rows
                    ' still yields only one row, the first one returned by the query.
                    If TypeOf spParam.Value Is String Then
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray(), " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtPosTillCounts As clsDtPosTillCounts = New clsDtPosTillCounts()
                            sdaAdapter.Fill(dtPosTillCounts)
                            If dtPosTillCounts.Rows.Count > 0 Then
                                drPosTillCounts = dtPosTillCounts.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataRow: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try

            Return (drPosTillCounts)
        End Using

    End Function

    ' ************************************************************************
    ' Return "PosTillCounts" DataRow based on primary key
    ' ************************************************************************
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection _
            , ByVal intTillCountID As Integer) As clsDrPosTillCounts

        Using objTrace As New TraceObject
            Dim drPosTillCounts As clsDrPosTillCounts = Nothing

            Try
                Dim strSQL As String
                strSQL = _
                "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
             "FROM [PosTillCounts] " & _
             "WHERE [TillCountID] = @TillCountID"
                ' Looks up by TillCountID on the caller's connection, with the same connection
                ' handling by Fill as the other GetDataRow overloads.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    With scCommand.Parameters
                        .AddWithValue("@TillCountID", intTillCountID)
                    End With
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtPosTillCounts As clsDtPosTillCounts = New clsDtPosTillCounts()
                            sdaAdapter.Fill(dtPosTillCounts)

                            ' A TillCountID with no matching row leaves the result as Nothing
                            ' rather than raising an error.
                            If dtPosTillCounts.Rows.Count > 0 Then
                                drPosTillCounts = dtPosTillCounts.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataRow: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try

            Return (drPosTillCounts)
        End Using

    End Function


#End Region

#Region " Get - DataTable "

    ' ************************************************************************
    ' Returns DataTable containing all records in PosTillCounts table
    ' ************************************************************************
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPosTillCounts

        Using objTrace As New TraceObject
            Dim dtPosTillCounts As clsDtPosTillCounts

            Try
                Dim strSQL As String
                strSQL = _
                "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                "FROM [PosTillCounts]"
                ' Returns every row of the table, with no filter or sort. An empty table yields an
                ' empty clsDtPosTillCounts, not Nothing.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' The table is created only after the command and adapter are built. A
                        ' failure before Fill throws, so the Return below never sees an unassigned
                        ' table.
                        dtPosTillCounts = New clsDtPosTillCounts()
                        sdaAdapter.Fill(dtPosTillCounts)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try

            Return (dtPosTillCounts)
        End Using

    End Function

    ''' <summary>
    ''' Returns all rows sorted by strOrderBy, which is inserted as-is after ORDER BY. An empty or
    ''' Nothing sort falls back to (SELECT NULL), which leaves the order to the server. The sort
    ''' argument comes before the connection, unlike the filter overloads.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String _
            , ByVal scConnection As SqlConnection _
            ) As clsDtPosTillCounts

        Using objTrace As New TraceObject
            Dim dtPosTillCounts As clsDtPosTillCounts

            Try
                Dim strSQL As String
                strSQL = _
                "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                "FROM [PosTillCounts]"
                'Add the order by
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtPosTillCounts = New clsDtPosTillCounts()
                        sdaAdapter.Fill(dtPosTillCounts)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try

            Return (dtPosTillCounts)
        End Using

    End Function


    ''' <summary>
    ''' Filters the whole table with an equality test for each parameter, joined with AND. All
    ''' matching rows are kept, whereas the GetDataRow overloads keep only the first.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection _
            , ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDtPosTillCounts

        Using objTrace As New TraceObject
            Dim dtPosTillCounts As clsDtPosTillCounts

            Try
                Dim strSQL As String
                Dim aList As New List(Of String)
                strSQL = _
                "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                "FROM [PosTillCounts]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray(), " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Each parameter object is added to this command's collection as it is, so it
                    ' must already carry its value when passed in.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtPosTillCounts = New clsDtPosTillCounts()
                        sdaAdapter.Fill(dtPosTillCounts)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try

            Return (dtPosTillCounts)
        End Using

    End Function

    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String _
            , ByVal scConnection As SqlConnection _
            , ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDtPosTillCounts

        Using objTrace As New TraceObject
            Dim dtPosTillCounts As clsDtPosTillCounts

            Try
                Dim strSQL As String
                Dim aList As New List(Of String)
                strSQL = _
                "SELECT " & _
                    "[TillCountID], " & _
                    "[fldSalesShiftID], " & _
                    "[DenominationID], " & _
                    "[Count], " & _
                    "[Value], " & _
                    "[TotalValue] " & _
                "FROM [PosTillCounts]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' The WHERE clause is appended before the ORDER BY that follows, because SQL
                ' requires that order; appending the conditions after the sort would produce an
                ' invalid statement.
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray(), " AND ")
                End If
                'Add the order by
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtPosTillCounts = New clsDtPosTillCounts()
                        ' The rows arrive in the order set by strOrderBy, and the typed table
                        ' keeps them in that order.
                        sdaAdapter.Fill(dtPosTillCounts)
                    End Using

                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try

            Return (dtPosTillCounts)
        End Using

    End Function


#End Region


#End Region

End Class
