' Reads rows of the TRANSACTIONSTATE table, with its three columns, into the typed containers
' clsDsTRANSACTIONSTATE (data set), clsDtTRANSACTIONSTATE (data table) and clsDrTRANSACTIONSTATE
' (single row). The data set methods open and close their own connection from
' modGlobals.g_strConnectionString. The data row and data table methods run on a connection the
' caller supplies, so several reads can share it. The filtered overloads build a WHERE clause from
' the names of the SqlParameter objects passed in, with an equality or LIKE test per parameter.
' Every method traces failures through TraceObject and rethrows them.
Option Explicit On
Option Infer Off

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTRANSACTIONSTATE

    '''----------------------------------------------------------------------------------------
    '''<summary>
    '''   Loads a data set TRANSACTIONSTATE table record based on the primary key. </summary>
    '''
    ''' <param name="lngfldTransactionStateID">fldTransactionStateID</param>
    '''
    ''' <returns>
    '''   Data Set with loaded record.</returns>
    '''----------------------------------------------------------------------------------------
    Friend Shared Function GetDataSet(
    ByVal lngfldTransactionStateID As Int64 _
    ) As clsDsTRANSACTIONSTATE
        ' The TraceObject lives for the whole call, so the catch blocks below can hand it the
        ' exception before it is disposed.
        Using objTrace As New TraceObject()
            ' Set to Nothing first, so the return value is defined before any work is done; on
            ' failure the method throws instead of returning, so callers receive either a filled
            ' data set or an exception.
            GetDataSet = Nothing

            Try

                Dim strSelectSQL As String
                ' The key is passed as a parameter, not concatenated, so the text is the same for
                ' every ID and the value never becomes part of the SQL.
                strSelectSQL = "" _
                 & "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE] " _
                 & "WHERE [fldTransactionStateID] = @fldTransactionStateID"

                ' A new connection is created for this call alone, so no connection state is kept
                ' between calls.
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSelectSQL, scConnection)
                        ' Five seconds instead of the ADO.NET default of 30; a slower query raises
                        ' a SqlException, which the general catch below wraps.
                        scCommand.CommandTimeout = 5
                        ' AddWithValue infers the SQL type from the Int64 argument, so the
                        ' parameter is sent as bigint.
                        scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            GetDataSet = New clsDsTRANSACTIONSTATE()
                            ' Naming the table "TRANSACTIONSTATE" makes the adapter load rows into
                            ' the data set's table of that name; an unknown ID leaves that table
                            ' empty rather than returning Nothing.
                            sdaAdapter.Fill(GetDataSet, "TRANSACTIONSTATE")
                        End Using
                    End Using
                    ' The connection is closed explicitly, and the enclosing Using block closes it
                    ' again if an exception skips this line.
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is traced and rethrown unchanged, so it reaches callers as itself
                ' rather than wrapped like the other errors below.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ' Any other failure, such as a connection, timeout or SQL error, is traced and
                ' then wrapped in an ApplicationException that carries the method tag, the table
                ' name and the original message, with the original kept as InnerException.
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: " & _
                 "Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''----------------------------------------------------------------------------------------
    '''<summary>
    '''   Gets a data set with TRANSACTIONSTATE records based on the primary key
    '''   with a custom SORT ORDER. </summary>
    '''
    ''' <param name="lngfldTransactionStateID">fldTransactionStateID</param>
    ''' <param name="strOrderBy">Custom safe order by clause without the words "order by"</param>
    '''
    ''' <returns>
    '''   Data Set with loaded record.</returns>
    '''----------------------------------------------------------------------------------------
    Friend Shared Function GetDataSetSort( _
     ByVal strOrderBy As String, _
     ByVal lngfldTransactionStateID As Int64 _
    ) As clsDsTRANSACTIONSTATE
        Using objTrace As New TraceObject()
            GetDataSetSort = Nothing

            Try

                Dim strSelectSQL As String
                ' The caller's text follows ORDER BY exactly as given; for example
                ' "[fldTransactionStateDescription] DESC" yields "... WHERE
                ' [fldTransactionStateID] = @fldTransactionStateID ORDER BY
                ' [fldTransactionStateDescription] DESC". An empty string leaves a bare ORDER BY,
                ' which SQL Server rejects, and that error is wrapped by the general catch.
                strSelectSQL = "" _
                 & "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE] " _
                 & "WHERE [fldTransactionStateID] = @fldTransactionStateID" _
                 & " ORDER BY " & strOrderBy
                ' Same connection handling as GetDataSet: a private connection opened and closed
                ' within this call.
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSelectSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            GetDataSetSort = New clsDsTRANSACTIONSTATE()
                            sdaAdapter.Fill(GetDataSetSort, "TRANSACTIONSTATE")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: " & _
                 "Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''----------------------------------------------------------------------------------------
    '''<summary>
    '''   Gets a data set with one TRANSACTIONSTATE record based on the primary key. </summary>
    '''
    ''' <param name="lngfldTransactionStateID">fldTransactionStateID</param>
    '''
    ''' <returns>
    '''   Data Set with loaded record.</returns>
    '''----------------------------------------------------------------------------------------
    Friend Shared Function GetRecord( _
     ByVal lngfldTransactionStateID As Int64 _
    ) As clsDsTRANSACTIONSTATE
        Using objTrace As New TraceObject()
            GetRecord = Nothing

            Try

                'Chr(91) = [ Chr(93) = ]
                Dim strSelectSQL As String
                ' The same query as GetDataSet, with the key passed as a parameter; the two return
                ' the same result for the same ID.
                strSelectSQL = "" _
                 & "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE] " _
                 & "WHERE [fldTransactionStateID] = @fldTransactionStateID"
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSelectSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            GetRecord = New clsDsTRANSACTIONSTATE()
                            ' Filling the named table means a missing ID produces an empty
                            ' TRANSACTIONSTATE table, not Nothing.
                            sdaAdapter.Fill(GetRecord, "TRANSACTIONSTATE")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetRecord: " & _
                 "Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''----------------------------------------------------------------------------------------
    '''<summary>
    '''   Gets a dataset with TRANSACTIONSTATE records filtered by the arguments. </summary>
    '''
    ''' <param name="aspParams">Array of Sql parameters.</param>
    '''
    ''' <returns>
    '''   Data Set filtered based on the specified parameters.</returns>
    '''----------------------------------------------------------------------------------------
    Friend Shared Function GetRecord( _
     ByVal ParamArray aspParams() As SqlParameter _
    ) As clsDsTRANSACTIONSTATE
        Using objTrace As New TraceObject()
            GetRecord = Nothing

            Try

                Dim strSQL As String
                Dim param As SqlParameter
                Dim strParamList As New List(Of String)()

                'Chr(91) = [ Chr(93) = ]
                strSQL = "" _
                 & "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"
                ' Each parameter contributes one condition, and its column name comes from the
                ' parameter name, so each name must match a column of TRANSACTIONSTATE.
                For Each param In aspParams
                    ' A name without the leading "@" is rejected before any SQL is sent; the
                    ' exception is raised inside the Try, so callers receive it wrapped by the
                    ' general catch.
                    If Not param.ParameterName.StartsWith("@"c) Then _
                     Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' Trim removes "@" from both ends of the name; for example
                    ' "@fldTransactionStateActive" gives "[fldTransactionStateActive] =
                    ' @fldTransactionStateActive".
                    strParamList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                Next
                ' With no parameters no WHERE clause is added, so the call returns every row in
                ' the table.
                If strParamList.Count > 0 Then
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", strParamList.ToArray())
                End If

                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' The same SqlParameter objects are attached to this command; ADO.NET
                        ' rejects a parameter that is already held by another command's
                        ' collection, so pass new parameter objects on each call.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            GetRecord = New clsDsTRANSACTIONSTATE()
                            sdaAdapter.Fill(GetRecord, "TRANSACTIONSTATE")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetRecord: " & _
                 "Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''----------------------------------------------------------------------------------------
    '''<summary>
    '''   Gets a dataset with TRANSACTIONSTATE records filtered by arguments using LIKE syntax for strings. </summary>
    '''
    ''' <param name="aspParams">Array of Sql parameters.</param>
    '''
    ''' <returns>
    '''   Data Set filtered based on the specified parameters.</returns>
    '''----------------------------------------------------------------------------------------
    Friend Shared Function GetRecordLike( _
     ByVal ParamArray aspParams() As SqlParameter _
    ) As clsDsTRANSACTIONSTATE
        Using objTrace As New TraceObject()
            GetRecordLike = Nothing

            Try

                Dim strSQL As String
                Dim param As SqlParameter
                Dim strParamList As New List(Of String)()

                'Chr(91) = [ Chr(93) = ]
                strSQL = "" _
                 & "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@"c) Then _
                     Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' Only a value whose runtime type is String gets LIKE; numbers, booleans and a
                    ' Nothing value, for which the TypeOf test is False, get an equality test.
                    If TypeOf (param.Value) Is String Then
                        ' No wildcards are added here, so the value must include them itself;
                        ' "Open%" matches descriptions starting with "Open", while "Open" alone
                        ' behaves like an equality match.
                        strParamList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & param.ParameterName)
                    Else
                        ' For example, the parameters @fldTransactionStateDescription = "Open%"
                        ' and @fldTransactionStateActive = True give
                        ' "[fldTransactionStateDescription] LIKE @fldTransactionStateDescription
                        ' AND [fldTransactionStateActive] = @fldTransactionStateActive".
                        strParamList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                    End If
                Next
                ' Conditions are joined with AND, so a row must satisfy every parameter; with
                ' none, all rows are returned.
                If strParamList.Count > 0 Then
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", strParamList.ToArray())
                End If

                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            GetRecordLike = New clsDsTRANSACTIONSTATE()
                            sdaAdapter.Fill(GetRecordLike, "TRANSACTIONSTATE")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetRecord: " & _
                 "Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''----------------------------------------------------------------------------------------
    '''<summary>
    '''   Gets a data row with one TRANSACTIONSTATE record in a shared connection. </summary>
    '''
    ''' <param name="scConnection">Shared database connection.</param>
    '''
    ''' <returns>
    '''   Data Row with the loaded record from the specified connection.</returns>
    '''----------------------------------------------------------------------------------------
    Friend Shared Function GetDataRow( _
     ByVal scConnection As SqlConnection _
    ) As clsDrTRANSACTIONSTATE
        Using objTrace As New TraceObject()
            GetDataRow = Nothing

            Try

                'Chr(91) = [ Chr(93) = ]
                Dim strSelectSQL As String
                ' No WHERE and no ORDER BY clause, so the whole table is read and the first row is
                ' whichever one the server returns first.
                strSelectSQL = "" _
                 & "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"
                ' The command runs on the caller's connection, and this method neither opens nor
                ' closes it itself.
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtTRANSACTIONSTATE()
                            ' SqlDataAdapter.Fill opens a closed connection and closes it again
                            ' afterwards, but leaves an already open connection open, so the
                            ' caller's connection ends in the state it had before.
                            sdaAdapter.Fill(dt)
                            ' An empty table leaves the result as Nothing, so callers must test
                            ' for Nothing rather than expect an empty row.
                            If dt.Rows.Count > 0 Then
                                ' Only the first row is kept; any further rows are discarded with
                                ' the table when the Using block ends.
                                GetDataRow = dt.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataRow: " & _
                 "Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''----------------------------------------------------------------------------------------
    '''<summary>
    '''   Gets a data row filtered by arguments with TRANSACTIONSTATE records in a shared connection. </summary>
    '''
    ''' <param name="scConnection">Shared database connection.</param>
    ''' <param name="aspParams">Array of Sql parameters.</param>
    '''
    ''' <returns>
    '''   Data Row filtered based on the specified parameters in the specified connection.</returns>
    '''----------------------------------------------------------------------------------------
    Friend Shared Function GetDataRow( _
     ByVal scConnection As SqlConnection, _
     ByVal ParamArray aspParams() As SqlParameter _
    ) As clsDrTRANSACTIONSTATE
        Using objTrace As New TraceObject()
            GetDataRow = Nothing

            Try

                Dim strSQL As String
                Dim param As SqlParameter
                Dim strParamList As New List(Of String)()

                'Chr(91) = [ Chr(93) = ]
                strSQL = "" _
                 & "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"
                ' Builds the same equality WHERE clause as GetRecord with parameters, including
                ' the "@" check and the AND join.
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@"c) Then _
                     Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    strParamList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                Next
                If strParamList.Count > 0 Then
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", strParamList.ToArray())
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtTRANSACTIONSTATE()
                            sdaAdapter.Fill(dt)
                            ' Several matching rows still yield only the first; no ORDER BY is
                            ' applied, so which one is first is up to the server. No match returns
                            ' Nothing.
                            If dt.Rows.Count > 0 Then
                                GetDataRow = dt.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataRow: " & _
                 "Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''----------------------------------------------------------------------------------------
    '''<summary>
    '''   Gets a data row filtered by arguments with TRANSACTIONSTATE records in a shared connection using LIKE syntax for strings. </summary>
    '''
    ''' <param name="scConnection">Shared database connection.</param>
    ''' <param name="aspParams">Array of Sql parameters.</param>
    '''
    ''' <returns>
    '''   Data Row filtered based on the specified parameters in the specified connection.</returns>
    '''----------------------------------------------------------------------------------------
    Friend Shared Function GetDataRowLike( _
     ByVal scConnection As SqlConnection, _
     ByVal ParamArray aspParams() As SqlParameter _
    ) As clsDrTRANSACTIONSTATE
        Using objTrace As New TraceObject()
            GetDataRowLike = Nothing

            Try

                Dim strSQL As String
                Dim param As SqlParameter
                Dim strParamList As New List(Of String)()

                'Chr(91) = [ Chr(93) = ]
                strSQL = "" _
                 & "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@"c) Then _
                     Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' The same rule as GetRecordLike: String values are compared with LIKE and all
                    ' others with "=", with any wildcards supplied in the value itself.
                    If TypeOf (param.Value) Is String Then
                        strParamList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & param.ParameterName)
                    Else
                        strParamList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                    End If
                Next
                If strParamList.Count > 0 Then
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", strParamList.ToArray())
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtTRANSACTIONSTATE()
                            sdaAdapter.Fill(dt)
                            ' Returns the first row that passes every condition, or Nothing when
                            ' none does.
                            If dt.Rows.Count > 0 Then
                                GetDataRowLike = dt.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataRow: " & _
                 "Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''----------------------------------------------------------------------------------------
    '''<summary>
    '''   Gets a data row based on the primary key with a TRANSACTIONSTATE record in a shared connection. </summary>
    '''
    ''' <param name="scConnection">Shared database connection.</param>
    ''' <param name="lngfldTransactionStateID">fldTransactionStateID</param>
    '''
    ''' <returns>
    '''   Data Row based on the specified primary key in a shared database connection.</returns>
    '''----------------------------------------------------------------------------------------
    Friend Shared Function GetDataRow( _
     ByVal scConnection As SqlConnection, _
     ByVal lngfldTransactionStateID As Int64 _
    ) As clsDrTRANSACTIONSTATE
        Using objTrace As New TraceObject()
            GetDataRow = Nothing

            Try

                Dim strSelectSQL As String
                strSelectSQL = "" _
                 & "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE] " _
                 & "WHERE [fldTransactionStateID] = @fldTransactionStateID"

                ' The key lookup runs on the caller's connection; Fill opens and closes it only if
                ' it was closed.
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtTRANSACTIONSTATE()
                            sdaAdapter.Fill(dt)
                            ' The key is the primary key, so at most one row is expected; Nothing
                            ' means no row has that ID.
                            If dt.Rows.Count > 0 Then
                                GetDataRow = dt.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataRow: " & _
                 "Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''----------------------------------------------------------------------------------------
    '''<summary>
    '''   Gets a data table with all TRANSACTIONSTATE records in a shared database connection. </summary>
    '''
    ''' <param name="scConnection">Shared database connection.</param>
    '''
    ''' <returns>
    '''   Data Table with all TRANSACTIONSTATE records in a shared database connection.</returns>
    '''----------------------------------------------------------------------------------------
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtTRANSACTIONSTATE
        Using objTrace As New TraceObject()
            GetDataTable = Nothing

            Try

                Dim strSelectSQL As String
                strSelectSQL = "" _
                 & "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"
                ' The full table is read on the caller's connection, in the order the server
                ' returns it.
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' The table is created before Fill, so an empty TRANSACTIONSTATE table
                        ' gives an empty clsDtTRANSACTIONSTATE rather than Nothing.
                        GetDataTable = New clsDtTRANSACTIONSTATE()
                        sdaAdapter.Fill(GetDataTable)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: " & _
                 "Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''----------------------------------------------------------------------------------------
    '''<summary>
    '''   Gets a data table with all TRANSACTIONSTATE records in a shared database connection 
    '''   with a custom SORT ORDER. </summary>
    '''
    ''' <param name="strOrderBy">Custom safe order by clause without the words "order by"</param>
    ''' <param name="scConnection">Shared database connection.</param>
    '''
    ''' <returns>
    '''   Data Table with all TRANSACTIONSTATE records in a shared database connection.</returns>
    '''----------------------------------------------------------------------------------------
    Friend Shared Function GetDataTableSort( _
     ByVal strOrderBy As String, _
     ByVal scConnection As SqlConnection _
    ) As clsDtTRANSACTIONSTATE
        Using objTrace As New TraceObject()
            GetDataTableSort = Nothing

            Try

                Dim strSelectSQL As String
                ' The caller's text is appended after ORDER BY as given; for example
                ' "[fldTransactionStateID]" sorts the whole table by ID.
                strSelectSQL = "" _
                 & "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]" _
                 & " ORDER BY " & strOrderBy
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' Unlike the data set methods, Fill here gets no table name, because the
                        ' rows go straight into the typed data table.
                        GetDataTableSort = New clsDtTRANSACTIONSTATE()
                        sdaAdapter.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: " & _
                 "Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''----------------------------------------------------------------------------------------
    '''<summary>
    '''   Gets a data table filtered by arguments with TRANSACTIONSTATE records in a shared connection. </summary>
    '''
    ''' <param name="scConnection">Shared database connection.</param>
    ''' <param name="aspParams">Array of Sql parameters.</param>
    '''
    ''' <returns>
    '''   Data Table filtered based on the specified parameters in the specified connection.</returns>
    '''----------------------------------------------------------------------------------------
    Friend Shared Function GetDataTable( _
     ByVal scConnection As SqlConnection, _
     ByVal ParamArray aspParams() As SqlParameter _
    ) As clsDtTRANSACTIONSTATE
        Using objTrace As New TraceObject()
            GetDataTable = Nothing

            Try

                Dim strSQL As String
                Dim param As SqlParameter
                Dim strParamList As New List(Of String)()

                'Chr(91) = [ Chr(93) = ]
                strSQL = "" _
                 & "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@"c) Then _
                     Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    strParamList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                Next
                ' An empty parameter list adds no WHERE clause, so this overload then returns the
                ' same rows as GetDataTable with only a connection.
                If strParamList.Count > 0 Then
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", strParamList.ToArray())
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' Returns all matching rows, where GetDataRow returns only the first.
                        GetDataTable = New clsDtTRANSACTIONSTATE()
                        sdaAdapter.Fill(GetDataTable)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: " & _
                 "Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''----------------------------------------------------------------------------------------
    '''<summary>
    '''   Gets a data table filtered by arguments with TRANSACTIONSTATE records in a shared connection
    '''   with a custom SORT ORDER.</summary>
    '''
    ''' <param name="strOrderBy">Custom safe order by clause without the words "order by"</param>
    ''' <param name="scConnection">Shared database connection.</param>
    ''' <param name="aspParams">Array of Sql parameters.</param>
    '''
    ''' <returns>
    '''   Data Table filtered based on the specified parameters in the specified connection.</returns>
    '''----------------------------------------------------------------------------------------
    Friend Shared Function GetDataTableSort( _
     ByVal strOrderBy As String, _
     ByVal scConnection As SqlConnection, _
     ByVal ParamArray aspParams() As SqlParameter _
    ) As clsDtTRANSACTIONSTATE
        Using objTrace As New TraceObject()
            GetDataTableSort = Nothing

            Try

                Dim strSQL As String
                Dim param As SqlParameter
                Dim strParamList As New List(Of String)()

                'Chr(91) = [ Chr(93) = ]
                strSQL = "" _
                 & "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@"c) Then _
                     Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    strParamList.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                Next
                If strParamList.Count > 0 Then
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", strParamList.ToArray())
                End If
                ' ORDER BY is appended after the optional WHERE clause, as SQL requires; for
                ' example, the order "[fldTransactionStateDescription]" with
                ' @fldTransactionStateActive = True gives "... WHERE [fldTransactionStateActive] =
                ' @fldTransactionStateActive ORDER BY [fldTransactionStateDescription]".
                strSQL = strSQL & " ORDER BY " & strOrderBy
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' The parameters are attached only after the SQL text is complete; their names
                    ' must match the placeholders generated above, which they do because each
                    ' placeholder is the parameter's own name.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataTableSort = New clsDtTRANSACTIONSTATE()
                        sdaAdapter.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: " & _
                 "Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
