' Reads rows from the CUSTOMER table into typed data sets, data tables and single data rows,
' always selecting the same sixteen columns. The data set methods open and close their own
' connection from g_strConnectionString, while the row and table methods run on a connection the
' caller passes in. Filters come either from one fldCustomerID value or from SqlParameter arrays
' whose names double as column names in a WHERE clause. Sort text is checked by IsSafeOrderBy
' before it is appended. Failures are logged through TraceObject and rethrown wrapped in
' ApplicationException, except thread aborts, which pass through unchanged.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbCUSTOMER

#Region "Datasets"

    ''' <summary>
    ''' Populate a CUSTOMER data set using a partial in-line SQL statement.
    ''' </summary>
    ''' <param name="strOrderBy">Fields and sort direction for the ORDER BY clause.</param>
    ''' <param name="aspParams">Optional sql parameters to generate a partial WHERE clause in the SQL.</param>
    ''' <remarks>Each parameter name must start with '@' and name a column.
    ''' String values are matched with LIKE, other values with =.</remarks>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsCUSTOMER

        ' The trace object spans the whole call, including the Return, so every exception reaches
        ' it before leaving the method.
        Using objTrace = New TraceObject

            Dim strSearch As String
            Dim dsCUSTOMER As clsDsCUSTOMER
            Try
                ' Criteria are built one per parameter, in the order given, and later joined with
                ' AND, so a row must satisfy every parameter to be returned.
                Dim strcriteria As New List(Of String)
                strSearch = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"
                ' Example: a parameter named "@fldCustomerName" with value "Smi%" adds
                ' "[fldCustomerName] LIKE @fldCustomerName", and one named "@fldCustomerActive"
                ' with value True adds "[fldCustomerActive] = @fldCustomerActive". If the array is
                ' passed explicitly as Nothing, the loop fails and the caller gets the wrapped
                ' ApplicationException.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' The name serves both as the placeholder in the SQL and, without its '@', as
                    ' the column name. A name without '@' could not serve as a placeholder, so it
                    ' is refused before any SQL runs. Because this check is inside the Try, the
                    ' caller sees it wrapped by the generic Catch below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' Only a value that is actually a String selects LIKE. Nothing, DBNull,
                    ' numbers, dates and booleans all take the = branch, so a string parameter
                    ' whose value has not been set yet is compared with =.
                    If TypeOf (spParam.Value) Is String Then
                        ' Trim removes '@' from both ends of the name, so "@fldCustomerCode"
                        ' becomes the column "fldCustomerCode". A name that is not a CUSTOMER
                        ' column is only rejected by the server when the query runs.
                        strcriteria.Add("[" + spParam.ParameterName.Trim(New Char() {"@"c}) + "] LIKE " + spParam.ParameterName)
                    Else
                        strcriteria.Add("[" + spParam.ParameterName.Trim(New Char() {"@"c}) + "] = " + spParam.ParameterName)
                    End If
                Next
                ' With no parameters, no WHERE is added and the query returns every customer row.
                If strcriteria.Count > 0 Then
                    strSearch += " WHERE " + Join(strcriteria.ToArray, " AND ")
                End If
                ' The sort text is appended to the SQL as written, so it must pass the pattern
                ' check first. Null, empty or whitespace-only text also fails here. The check runs
                ' after the parameter loop, so a bad parameter name is reported before a bad sort.
                If Not IsSafeOrderBy(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " + strOrderBy)
                End If
                ' Example: strOrderBy "[fldCustomerName] DESC" gives "... WHERE ... ORDER BY
                ' [fldCustomerName] DESC".
                strSearch += " ORDER BY " & strOrderBy
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSearch, scConnection)
                        ' CommandTimeout is in seconds; a query running longer than five seconds
                        ' fails with a timeout, which reaches the caller through the wrapping
                        ' Catch.
                        cmCommand.CommandTimeout = 5
                        ' The caller's SqlParameter objects themselves are attached, so their
                        ' values are bound to the placeholders built above. Names match by
                        ' construction because each placeholder was copied from a parameter name.
                        cmCommand.Parameters.AddRange(aspParams)
                        Using daDataAdapter As New SqlDataAdapter(cmCommand)
                            dsCUSTOMER = New clsDsCUSTOMER
                            ' Rows are loaded into the data set under the table name "CUSTOMER";
                            ' no match leaves that table empty rather than returning Nothing.
                            daDataAdapter.Fill(dsCUSTOMER, "CUSTOMER")
                        End Using
                    End Using
                    ' The explicit Close happens before the Using disposes the connection, so the
                    ' connection is released before the data set is returned.
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The original exception is kept as InnerException and its message is appended, so
                ' a sort-order rejection reads as this prefix followed by "Invalid sort order:
                ' ...".
                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: Error retrieving data from table ""CUSTOMER"": " + ex.Message, ex)
            End Try
            ' Reached only when the Try completed, because every Catch rethrows; dsCUSTOMER is
            ' therefore always assigned here.
            Return dsCUSTOMER
        End Using
    End Function


    ''' <summary>
    ''' Populates a CUSTOMER data set with a single record.
    ''' </summary>
    ''' <param name="lngfldCustomerID">Field for WHERE statement</param>
    Friend Shared Function GetDataSet(ByVal lngfldCustomerID As Long) As clsDsCUSTOMER

        Using objTrace = New TraceObject

            Dim strSQL As String
            Dim dsCUSTOMER As clsDsCUSTOMER
            Try
                ' The ID is bound as a parameter, not spliced into the text, so this query needs
                ' no sort or name checks.
                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER] WHERE [fldCustomerID] = @fldCustomerID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSQL, scConnection)
                        cmCommand.CommandTimeout = 5
                        ' AddWithValue infers the SQL type from the Long argument (bigint). An ID
                        ' that matches no row, such as 0, yields a data set with an empty CUSTOMER
                        ' table.
                        cmCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                        Using daDataAdapter As New SqlDataAdapter(cmCommand)
                            dsCUSTOMER = New clsDsCUSTOMER()
                            daDataAdapter.Fill(dsCUSTOMER, "CUSTOMER")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: Error retrieving data from table ""CUSTOMER"": " + ex.Message, ex)
            End Try
            Return dsCUSTOMER
        End Using
    End Function


    ''' <summary>
    ''' Populate a CUSTOMER data set using a single field.
    ''' </summary>
    ''' <param name="strOrderBy">Name of table and field and whether it is to be sorted in ascending (ASC) or descending (DESC) order</param>
    ''' <param name="lngfldCustomerID">Field for WHERE statement.</param>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal lngfldCustomerID As Long) As clsDsCUSTOMER

        Using objTrace = New TraceObject

            Dim strSQL As String
            Dim dsCUSTOMER As clsDsCUSTOMER

            Try
                ' The check comes first, so no connection is opened for a rejected sort clause.
                If Not IsSafeOrderBy(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " + strOrderBy)
                End If
                ' The WHERE restricts the result to rows with this one ID, and the ORDER BY only
                ' orders those rows.
                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER] WHERE [fldCustomerID] = @fldCustomerID ORDER BY " & strOrderBy
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSQL, scConnection)
                        cmCommand.CommandTimeout = 5
                        cmCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                        Using daDataAdapter As New SqlDataAdapter(cmCommand)
                            dsCUSTOMER = New clsDsCUSTOMER
                            daDataAdapter.Fill(dsCUSTOMER, "CUSTOMER")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Failures here carry the "GetDataSet" prefix, so log text alone does not tell
                ' this method apart from the unsorted one.
                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: Error retrieving data from table ""CUSTOMER"": " + ex.Message, ex)
            End Try
            Return dsCUSTOMER
        End Using
    End Function


    ''' <summary>
    ''' Populate a CUSTOMER data set using a single field.
    ''' </summary>
    ''' <param name="lngfldCustomerID">Field for WHERE statement.</param>
    Friend Shared Function GetRecord(ByVal lngfldCustomerID As Long) As clsDsCUSTOMER

        Using objTrace = New TraceObject

            Dim strSQL As String
            Dim dsCUSTOMER As clsDsCUSTOMER

            Try
                ' Runs the same query as GetDataSet(Long) and returns the same data set shape,
                ' including an empty table when the ID is not found.
                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER] WHERE [fldCustomerID] = @fldCustomerID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSQL, scConnection)
                        cmCommand.CommandTimeout = 5
                        cmCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                        Using daDataAdapter As New SqlDataAdapter(cmCommand)
                            dsCUSTOMER = New clsDsCUSTOMER
                            daDataAdapter.Fill(dsCUSTOMER, "CUSTOMER")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetRecord: Error retrieving data from table ""CUSTOMER"": " + ex.Message, ex)
            End Try
            Return dsCUSTOMER
        End Using
    End Function

    ''' <summary>
    ''' Populate a CUSTOMER data set using a partial in-line SQL statement.
    ''' </summary>
    ''' <param name="aspParams">Optional sql parameters to generate a partial WHERE clause in the SQL.</param>
    ''' <remarks>Each parameter name must start with '@' and name a column; all values are matched with =.</remarks>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsCUSTOMER

        Using objTrace = New TraceObject
            Dim strSearch As String
            Dim dsCUSTOMER As clsDsCUSTOMER

            Try
                Dim strcriteria As New List(Of String)

                strSearch = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"
                ' Unlike the Like variants, every parameter is compared with =, so a string value
                ' such as "Smi%" matches only that exact text, percent sign included.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If

                    strcriteria.Add("[" + spParam.ParameterName.Trim(New Char() {"@"c}) + "] = " + spParam.ParameterName)
                Next
                ' An empty parameter list again means no WHERE and every customer row.
                If strcriteria.Count > 0 Then
                    strSearch += " WHERE " + Join(strcriteria.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSearch, scConnection)
                        cmCommand.CommandTimeout = 5
                        ' A parameter left at Nothing still compares with =, which in SQL matches
                        ' no row rather than NULL columns.
                        cmCommand.Parameters.AddRange(aspParams)
                        Using daDataAdapter As New SqlDataAdapter(cmCommand)
                            dsCUSTOMER = New clsDsCUSTOMER
                            daDataAdapter.Fill(dsCUSTOMER, "CUSTOMER")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetRecord: Error retrieving data from table ""CUSTOMER"": " + ex.Message, ex)
            End Try
            Return dsCUSTOMER
        End Using
    End Function

    ''' <summary>
    ''' Populate a CUSTOMER data set using a partial in-line SQL statement.
    ''' </summary>
    ''' <param name="aspParams">Optional sql parameters to generate a partial WHERE clause in the SQL.</param>
    ''' <remarks>Each parameter name must start with '@' and name a column.
    ''' String values are matched with LIKE, other values with =.</remarks>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsCUSTOMER

        Using objTrace = New TraceObject

            Dim strSearch As String
            Dim dsCUSTOMER As clsDsCUSTOMER
            Try
                Dim strcriteria As New List(Of String)
                strSearch = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' Same LIKE-or-= choice as GetDataSetLikeSort, but without any ORDER BY, so
                    ' the server decides the row order.
                    If TypeOf (spParam.Value) Is String Then
                        strcriteria.Add("[" + spParam.ParameterName.Trim(New Char() {"@"c}) + "] LIKE " + spParam.ParameterName)
                    Else
                        strcriteria.Add("[" + spParam.ParameterName.Trim(New Char() {"@"c}) + "] = " + spParam.ParameterName)
                    End If
                Next
                If strcriteria.Count > 0 Then
                    strSearch += " WHERE " + Join(strcriteria.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSearch, scConnection)
                        cmCommand.CommandTimeout = 5
                        ' Wildcards in a string value are applied by the server's LIKE; without a
                        ' wildcard, LIKE acts as a whole-value comparison.
                        cmCommand.Parameters.AddRange(aspParams)
                        Using daDataAdapter As New SqlDataAdapter(cmCommand)
                            dsCUSTOMER = New clsDsCUSTOMER
                            daDataAdapter.Fill(dsCUSTOMER, "CUSTOMER")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' This method reports under the "GetRecord" prefix, the same prefix used by both
                ' GetRecord overloads.
                Throw New ApplicationException("clsDbCUSTOMER.GetRecord: Error retrieving data from table ""CUSTOMER"": " + ex.Message, ex)
            End Try
            Return dsCUSTOMER
        End Using
    End Function


#End Region

#Region "Datarows"

    ''' <summary>
    ''' Populate a CUSTOMER data row using the supplied connection.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection to the required database.</param>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrCUSTOMER

        Using objTrace = New TraceObject

            Dim strSQL As String
            ' Starts as Nothing so that an empty result returns Nothing instead of a row.
            Dim drCUSTOMER As clsDrCUSTOMER = Nothing
            Try
                ' There is no WHERE or ORDER BY, so the returned row is whichever one the server
                ' sends first.
                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"
                ' No connection is opened or closed here. SqlDataAdapter.Fill opens a closed
                ' connection and closes it again afterwards, and it leaves an already open one
                ' open, so the caller owns its state.
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        Using dtCUSTOMER As New clsDtCUSTOMER
                            ' Filling the typed table directly means its row type decides what
                            ' Rows(0) holds.
                            daDataAdapter.Fill(dtCUSTOMER)
                            If dtCUSTOMER.Rows.Count > 0 Then
                                ' The cast expects rows created by clsDtCUSTOMER to be
                                ' clsDrCUSTOMER; any other row type raises InvalidCastException,
                                ' reported through the wrapper below.
                                drCUSTOMER = CType(dtCUSTOMER.Rows(0), clsDrCUSTOMER)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataRow: Error retrieving data from table ""CUSTOMER"": " + ex.Message, ex)
            End Try

            Return drCUSTOMER
        End Using

    End Function

    ''' <summary>
    ''' Populate a CUSTOMER data row using the supplied connection and parameters.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection to the required database.</param>
    ''' <param name="aspParams">Optional sql parameters to generate a partial WHERE clause in the SQL.</param>
    ''' <remarks>Each parameter name must start with '@' and name a column; all values are matched with =.</remarks>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrCUSTOMER

        Using objTrace = New TraceObject

            Dim strSearch As String
            Dim drCUSTOMER As clsDrCUSTOMER = Nothing
            Try
                Dim strcriteria As New List(Of String)
                strSearch = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If

                    ' All parameters use =, so a string value must match the column exactly.
                    strcriteria.Add("[" + spParam.ParameterName.Trim(New Char() {"@"c}) + "] = " + spParam.ParameterName)
                Next
                If strcriteria.Count > 0 Then
                    strSearch += " WHERE " + Join(strcriteria.ToArray, " AND ")
                End If

                Using cmCommand As New SqlCommand(strSearch, scConnection)
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        Using dtCUSTOMER As New clsDtCUSTOMER
                            daDataAdapter.Fill(dtCUSTOMER)
                            ' When several rows match, only the first one returned is kept and the
                            ' rest are dropped.
                            If dtCUSTOMER.Rows.Count > 0 Then
                                drCUSTOMER = CType(dtCUSTOMER.Rows(0), clsDrCUSTOMER)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataRow: Error retrieving data from table ""CUSTOMER"": " + ex.Message, ex)
            End Try

            ' Nothing here means no row satisfied every parameter; with an empty parameter list it
            ' means the table itself is empty.
            Return drCUSTOMER
        End Using

    End Function

    ''' <summary>
    ''' Populate a CUSTOMER data row using the supplied connection and parameters.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection to the required database.</param>
    ''' <param name="aspParams">Optional sql parameters to generate a partial WHERE clause in the SQL.</param>
    ''' <remarks>Each parameter name must start with '@' and name a column.
    ''' String values are matched with LIKE, other values with =.</remarks>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrCUSTOMER

        Using objTrace = New TraceObject

            Dim strSearch As String
            Dim drCUSTOMER As clsDrCUSTOMER = Nothing
            Try
                Dim strcriteria As New List(Of String)
                strSearch = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' A LIKE pattern can match many customers, yet only the first row the server
                    ' returns is handed back, so callers wanting a specific one should make the
                    ' pattern exact.
                    If TypeOf (spParam.Value) Is String Then
                        strcriteria.Add("[" + spParam.ParameterName.Trim(New Char() {"@"c}) + "] LIKE " + spParam.ParameterName)
                    Else
                        strcriteria.Add("[" + spParam.ParameterName.Trim(New Char() {"@"c}) + "] = " + spParam.ParameterName)
                    End If
                Next
                If strcriteria.Count > 0 Then
                    strSearch += " WHERE " + Join(strcriteria.ToArray, " AND ")
                End If

                Using cmCommand As New SqlCommand(strSearch, scConnection)
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        Using dtCUSTOMER As New clsDtCUSTOMER
                            daDataAdapter.Fill(dtCUSTOMER)
                            If dtCUSTOMER.Rows.Count > 0 Then
                                drCUSTOMER = CType(dtCUSTOMER.Rows(0), clsDrCUSTOMER)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Failures here carry the "GetDataRow" prefix, the same as the two GetDataRow
                ' overloads.
                Throw New ApplicationException("clsDbCUSTOMER.GetDataRow: Error retrieving data from table ""CUSTOMER"": " + ex.Message, ex)
            End Try

            Return drCUSTOMER
        End Using

    End Function

    ''' <summary>
    ''' Populate a CUSTOMER data row using the supplied connection and parameters.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection to the required database.</param>
    ''' <param name="lngfldCustomerID">Field for WHERE statement.</param>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal lngfldCustomerID As Long) As clsDrCUSTOMER

        Using objTrace = New TraceObject

            Dim drCUSTOMER As clsDrCUSTOMER = Nothing
            Dim strSQL As String

            Try
                ' The ID filter is parameterised, so the supplied connection can be reused for
                ' many lookups without rebuilding any checks.
                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER] WHERE [fldCustomerID] = @fldCustomerID"
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    ' AddWithValue binds the Long as bigint; an ID not present leaves the table
                    ' empty.
                    cmCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        Using dtCUSTOMER As New clsDtCUSTOMER
                            daDataAdapter.Fill(dtCUSTOMER)
                            ' When the ID is absent, the method returns Nothing rather than
                            ' throwing, so callers must test for Nothing.
                            If dtCUSTOMER.Rows.Count > 0 Then
                                drCUSTOMER = CType(dtCUSTOMER.Rows(0), clsDrCUSTOMER)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataRow: Error retrieving data from table ""CUSTOMER"": " + ex.Message, ex)
            End Try

            Return drCUSTOMER
        End Using

    End Function


#End Region

#Region "Datatables"

    ''' <summary>
    ''' Populate a CUSTOMER data table using the supplied connection.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection to the required database.</param>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtCUSTOMER

        Using objTrace = New TraceObject

            Dim strSQL As String
            Dim dtCUSTOMER As clsDtCUSTOMER

            Try
                ' No filter or sort: every CUSTOMER row is loaded, in server order.
                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        ' A new table is created on every call, so callers never share rows
                        ' between results; an empty CUSTOMER table still returns an empty table,
                        ' not Nothing.
                        dtCUSTOMER = New clsDtCUSTOMER
                        daDataAdapter.Fill(dtCUSTOMER)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: Error retrieving data from table ""CUSTOMER"": " + ex.Message, ex)
            End Try

            Return dtCUSTOMER
        End Using

    End Function


    ''' <summary>
    ''' Populate a sorted CUSTOMER data table using the supplied connection.
    ''' </summary>
    ''' <param name="strOrderBy">Fields and sort direction for the ORDER BY clause.</param>
    ''' <param name="scConnection">SqlConnection to the required database.</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtCUSTOMER

        Using objTrace = New TraceObject

            Dim strSQL As String
            Dim dtCUSTOMER As clsDtCUSTOMER

            Try
                ' Validated before the SQL is built, so a rejected clause never reaches the
                ' supplied connection.
                If Not IsSafeOrderBy(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " + strOrderBy)
                End If
                ' Example: "fldCustomerCity, fldCustomerName DESC" sorts by city ascending, then
                ' by name descending within each city.
                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER] ORDER BY " & strOrderBy
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        dtCUSTOMER = New clsDtCUSTOMER
                        daDataAdapter.Fill(dtCUSTOMER)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Failures here carry the same "GetDataTable" prefix as the unsorted table method.
                Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: Error retrieving data from table ""CUSTOMER"": " + ex.Message, ex)
            End Try

            Return dtCUSTOMER
        End Using

    End Function

    ''' <summary>
    ''' Checks that a sort clause holds only column names, brackets, dots, commas and spaces.
    ''' </summary>
    Private Shared Function IsSafeOrderBy(ByVal strOrderBy As String) As Boolean
        ' Null or empty text is rejected outright, so callers must always supply a sort clause.
        If String.IsNullOrEmpty(strOrderBy) Then
            Return False
        End If
        ' Only a comma-separated list of names is allowed, where each name may be bracketed or
        ' dotted and may be followed by ASC or DESC.
        ' "[fldCustomerName] DESC, fldCustomerCode" passes, but any text with quotes, semicolons,
        ' dashes or parentheses is refused. Function calls and CASE expressions therefore cannot
        ' be used as sort keys.
        Dim strItem As String = "(\[[\w\s]+\]|\w+)(\.(\[[\w\s]+\]|\w+))*(\s+(ASC|DESC))?"
        ' The anchors ^ and $ force the whole string to be one list of items, so any extra text
        ' such as "fldCustomerName; x" fails. IgnoreCase lets "asc" and "Desc" pass, and
        ' "CUSTOMER.fldCustomerName asc" passes through the dotted part. "[Customer Name]" passes
        ' because brackets allow spaces inside, and a trailing comma fails because each comma must
        ' be followed by another item.
        Return Regex.IsMatch(strOrderBy, "^\s*" + strItem + "(\s*,\s*" + strItem + ")*\s*$", RegexOptions.IgnoreCase)
    End Function

#End Region

End Class
