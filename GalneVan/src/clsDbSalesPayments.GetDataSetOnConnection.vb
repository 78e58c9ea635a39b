' Builds and runs SELECT queries against the SalesPayments table, returning the columns fldSaleID,
' fldPaymentID and fldPaymentAmount either as a typed clsDtSalesPayments table or inside a typed
' clsDsSalesPayments dataset. The ParamArray overloads turn each SqlParameter's name into a WHERE
' condition on the column of the same name, joined with AND, once IsSafeParameterName has accepted
' the name; the Like variants use LIKE instead of = for string values. The overloads taking two
' Long values use a fixed WHERE on fldSaleID and fldPaymentID. Each Sort variant appends an ORDER
' BY clause whose text must first pass SafeOrderBy. Every query method follows one pattern: a
' 60-second command, a SqlDataAdapter fill on the caller's connection, and errors passed to a
' TraceObject and rethrown wrapped in an ApplicationException, except thread aborts, which are
' rethrown as they are.
Imports System.Text.RegularExpressions
Imports GalneVan.clsDbSalesPayments

Partial Public NotInheritable Class clsDbSalesPayments

#Region "Database Query Methods (Generated)"

    ''' <summary>
    ''' Gets a <see cref="clsDtSalesPayments"/> containing data retrieved from the "SalesPayments" table.
    ''' </summary>
    ''' <param name="scConnection">
    ''' The SQL connection to use.
    ''' </param>
    ''' <param name="aspParams">
    ''' Parameters specifying which records to retrieve.
    ''' <para>
    ''' Example:
    ''' <code>
    ''' formattedDataTable = GetDataTable(
    '''     someSqlConnection,
    '''     "@parameter1", someValue1,
    '''     "@anotherParameter", anotherValue)
    ''' </code>
    ''' </para>
    ''' </param>
    ''' <returns>
    ''' A <see cref="clsDtSalesPayments"/> containing a formatted table with the requested data.
    ''' </returns>
    Friend Shared Function GetDataTable(
        ByVal scConnection As SqlClient.SqlConnection,
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSalesPayments
        ' The trace object lives for the whole call, so both catch blocks can hand their exception
        ' to it before it is disposed at End Using.
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aryConditions As New List(Of String)
                ' The column list is spelled out rather than using *, so the rows line up with the
                ' three columns the typed table expects whatever else the table holds.
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                ' Append query parameters
                For Each scParam As SqlClient.SqlParameter In aspParams
                    ' Handle WHERE clause
                    If Not scParam.ParameterName.StartsWith("@"c) Then
                        ' This check runs before the regex check so a name without its '@' gets
                        ' the more specific message; the regex below would also reject it.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    ' Only names of the form '@' plus word characters reach the SQL text, because
                    ' the name is concatenated into the query both as a column name and as a
                    ' placeholder.
                    If Not IsSafeParameterName(scParam.ParameterName) Then
                        Throw New ApplicationException("Invalid parameter name. Parameter: " & scParam.ParameterName)
                    End If
                    ' The column name is the parameter name with its '@' trimmed, so a parameter
                    ' "@fldSaleID" with value 42 adds "[fldSaleID] = @fldSaleID" and the value
                    ' itself never enters the SQL text. A name that matches no column makes the
                    ' server reject the query, which surfaces as the wrapped exception below.
                    aryConditions.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                Next
                ' With no parameters the list stays empty, no WHERE is added and every row in the
                ' table is returned.
                If aryConditions.Count > 0 Then
                    ' Conditions are joined in the order the parameters were passed, so
                    ' "@fldSaleID" and "@fldPaymentID" give "WHERE [fldSaleID] = @fldSaleID AND
                    ' [fldPaymentID] = @fldPaymentID".
                    strSQL &= " WHERE " & Join(aryConditions.ToArray, " AND ")
                End If
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    ' Sixty seconds rather than the SqlCommand default of 30, so long reads are
                    ' allowed twice as long before a timeout exception is raised and wrapped.
                    scCommand.CommandTimeout = 60
                    ' The same parameter objects that produced the placeholders are attached here,
                    ' so every placeholder in the text has a matching value.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdaptor As New SqlClient.SqlDataAdapter(scCommand)
                        ' Populate a new data table
                        Dim tblData As New clsDtSalesPayments
                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards, while an already open connection is left open, so the caller
                        ' controls the connection's lifetime.
                        sdaAdaptor.Fill(tblData)
                        ' Returning inside the Using blocks disposes the adapter and command on
                        ' the way out; the filled table is not disposed and belongs to the caller.
                        Return tblData
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                ' A thread abort is caught separately so it is logged but not wrapped; the bare
                ' Throw rethrows the original exception with its stack intact, and the runtime
                ' would re-raise it at the end of the catch anyway.
                oTrace.Exception(tax)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                ' Every other failure, including the ApplicationExceptions raised by the name
                ' checks above, reaches the caller wrapped here, with the original kept as the
                ' inner exception and its message appended.
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same filtering as the ParamArray GetDataTable, with strOrderBy appended as an ORDER BY
    ''' clause after the WHERE conditions are built.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSalesPayments
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aryConditions As New List(Of String)
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                ' Append query parameters
                For Each scParam As SqlClient.SqlParameter In aspParams
                    ' Handle WHERE clause
                    If Not scParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    ' The name checks run for all parameters before SafeOrderBy is called, so a
                    ' bad parameter name is reported ahead of a bad sort expression.
                    If Not IsSafeParameterName(scParam.ParameterName) Then
                        Throw New ApplicationException("Invalid parameter name. Parameter: " & scParam.ParameterName)
                    End If
                    aryConditions.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                Next
                If aryConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryConditions.ToArray, " AND ")
                End If
                ' Append sort parameter
                strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)
                ' By this point the ORDER BY text has passed SafeOrderBy, so an invalid sort
                ' expression throws before any command is created or any database work is done.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdaptor As New SqlClient.SqlDataAdapter(scCommand)
                        ' Populate a new data table
                        Dim tblData As New clsDtSalesPayments
                        sdaAdaptor.Fill(tblData)
                        Return tblData
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                oTrace.Exception(tax)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Gets a <see cref="clsDtSalesPayments"/> containing data retrieved from the "SalesPayments" table.
    ''' <para>
    ''' The resulting DataTable will be filtered using WHERE in conjunction with the LIKE operator instead of =.
    ''' </para>
    ''' </summary>
    ''' <param name="scConnection"><inheritdoc cref="GetDataTable" select="param[@name='scConnection']"/></param>
    ''' <param name="aspParams"><inheritdoc cref="GetDataTable" select="param[@name='aspParams']"/></param>
    ''' <returns><inheritdoc cref="GetDataTable" select="returns"/></returns>
    Friend Shared Function GetDataTableLike(
        ByVal scConnection As SqlClient.SqlConnection,
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSalesPayments
        ' Like GetDataTable, but each string-valued parameter is matched with LIKE, so the caller
        ' can pass a pattern; other values still use =.
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aryConditions As New List(Of String)
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                ' Append query parameters
                For Each scParam As SqlClient.SqlParameter In aspParams
                    ' Handle WHERE clause
                    If Not scParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    If Not IsSafeParameterName(scParam.ParameterName) Then
                        Throw New ApplicationException("Invalid parameter name. Parameter: " & scParam.ParameterName)
                    End If
                    ' The operator is chosen by the parameter's runtime value, not its DbType: a
                    ' value of "ABC%" gives "[col] LIKE @col", while a Long 42 gives "[col] =
                    ' @col".
                    If TypeOf scParam.Value Is String Then
                        ' The value goes to LIKE as given, so the caller must add any % or _
                        ' wildcards; a string without wildcards matches only the exact text.
                        aryConditions.Add("[" & scParam.ParameterName.Trim("@"c) & "] LIKE " & scParam.ParameterName)
                    Else
                        ' A Nothing or DBNull value is not a String, so it also lands here and is
                        ' compared with =.
                        aryConditions.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                    End If
                Next
                If aryConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryConditions.ToArray, " AND ")
                End If
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdaptor As New SqlClient.SqlDataAdapter(scCommand)
                        ' Populate a new data table
                        Dim tblData As New clsDtSalesPayments
                        sdaAdaptor.Fill(tblData)
                        Return tblData
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                oTrace.Exception(tax)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Combines the LIKE filtering of GetDataTableLike with the ORDER BY handling of
    ''' GetDataTableSort, filtering first and then sorting.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSalesPayments
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aryConditions As New List(Of String)
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                ' Append query parameters
                For Each scParam As SqlClient.SqlParameter In aspParams
                    ' Handle WHERE clause
                    If Not scParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    If Not IsSafeParameterName(scParam.ParameterName) Then
                        Throw New ApplicationException("Invalid parameter name. Parameter: " & scParam.ParameterName)
                    End If
                    ' The same string test as GetDataTableLike decides between LIKE and =, one
                    ' parameter at a time, so a single call can mix both operators.
                    If TypeOf scParam.Value Is String Then
                        aryConditions.Add("[" & scParam.ParameterName.Trim("@"c) & "] LIKE " & scParam.ParameterName)
                    Else
                        aryConditions.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                    End If
                Next
                If aryConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryConditions.ToArray, " AND ")
                End If
                ' Append sort parameter
                strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)
                ' The final text has the shape SELECT … WHERE … ORDER BY …, with WHERE omitted
                ' when no parameters were passed; ORDER BY is always present because SafeOrderBy
                ' rejects an empty expression.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdaptor As New SqlClient.SqlDataAdapter(scCommand)
                        ' Populate a new data table
                        Dim tblData As New clsDtSalesPayments
                        sdaAdaptor.Fill(tblData)
                        Return tblData
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                oTrace.Exception(tax)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a <see cref="clsDtSalesPayments"/> containing data retrieved from the "SalesPayments" table.
    ''' </summary>
    ''' <param name="scConnection"><inheritdoc cref="GetDataTable" select="param[@name='scConnection']"/></param>
    ''' <param name="lngfldSaleID">
    ''' The value to filter fldSaleID with.
    ''' </param>
    ''' <param name="lngfldPaymentID">
    ''' The value to filter fldPaymentID with.
    ''' </param>
    ''' <returns><inheritdoc cref="GetDataTable" select="returns"/></returns>
    Friend Shared Function GetDataTable(
        ByVal scConnection As SqlClient.SqlConnection,
        ByVal lngfldSaleID As Long,
        ByVal lngfldPaymentID As Long) As clsDtSalesPayments
        ' The WHERE clause here is fixed to both key columns, so only rows matching both values
        ' are returned and no name checks are needed.
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                ' The SQL is a constant with two placeholders; only the values vary between calls.
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the parameter type from the Long argument, so both
                    ' values are sent as BigInt.
                    scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaAdaptor As New SqlClient.SqlDataAdapter(scCommand)
                        ' Populate a new data table
                        Dim tblData As New clsDtSalesPayments
                        sdaAdaptor.Fill(tblData)
                        Return tblData
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                oTrace.Exception(tax)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same fixed two-column filter as the GetDataTable overload with two Long values, plus a
    ''' checked ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldSaleID As Long, ByVal lngfldPaymentID As Long) As clsDtSalesPayments
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                ' SafeOrderBy is called while the string is being built, so an invalid sort
                ' expression throws before the command exists and is then wrapped by the catch
                ' below.
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID ORDER BY " & SafeOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaAdaptor As New SqlClient.SqlDataAdapter(scCommand)
                        ' Populate a new data table
                        Dim tblData As New clsDtSalesPayments
                        sdaAdaptor.Fill(tblData)
                        Return tblData
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                oTrace.Exception(tax)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a <see cref="clsDsSalesPayments"/> containing data retrieved from the "SalesPayments" table.
    ''' </summary>
    ''' <param name="scConnection"><inheritdoc cref="GetDataTable" select="param[@name='scConnection']"/></param>
    ''' <returns>
    ''' A <see cref="clsDsSalesPayments"/> containing a typed dataset with the data retrieved.
    ''' </returns>
    Friend Shared Function GetDataSet(
        ByVal scConnection As SqlClient.SqlConnection) As clsDsSalesPayments
        ' Unfiltered read: every row of SalesPayments is returned inside a new typed dataset
        ' instead of a standalone table.
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                ' No WHERE clause and no parameters, so the result size depends only on the
                ' table's contents.
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdaptor As New SqlClient.SqlDataAdapter(scCommand)
                        ' Populate a new dataset
                        Dim dsData As New clsDsSalesPayments
                        ' Rows go into the dataset's table named "SalesPayments"; the name given
                        ' to Fill is the source-table mapping, so it must match the table defined
                        ' in clsDsSalesPayments for the typed table to receive the rows.
                        sdaAdaptor.Fill(dsData, "SalesPayments")
                        Return dsData
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                oTrace.Exception(tax)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Unfiltered read like GetDataSet, ordered by a sort expression that must pass SafeOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDsSalesPayments
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                ' With no WHERE clause, ORDER BY follows the table name directly.
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments] ORDER BY " & SafeOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdaptor As New SqlClient.SqlDataAdapter(scCommand)
                        ' Populate a new dataset
                        Dim dsData As New clsDsSalesPayments
                        sdaAdaptor.Fill(dsData, "SalesPayments")
                        Return dsData
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                oTrace.Exception(tax)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Dataset counterpart of the ParamArray GetDataTable; a call with only a connection binds to
    ''' the overload without a ParamArray, since Visual Basic prefers it over an empty expanded
    ''' ParamArray, though both return all rows.
    ''' </summary>
    Friend Shared Function GetDataSet(
        ByVal scConnection As SqlClient.SqlConnection,
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSalesPayments
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aryConditions As New List(Of String)
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                ' Append query parameters
                For Each scParam As SqlClient.SqlParameter In aspParams
                    ' Handle WHERE clause
                    If Not scParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    If Not IsSafeParameterName(scParam.ParameterName) Then
                        Throw New ApplicationException("Invalid parameter name. Parameter: " & scParam.ParameterName)
                    End If
                    ' Builds the same "[name] = @name" condition as GetDataTable, so the two
                    ' methods return the same rows for the same parameters.
                    aryConditions.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                Next
                If aryConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryConditions.ToArray, " AND ")
                End If
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameter names were checked above, so the placeholders in the text and
                    ' the parameters added here line up one to one.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdaptor As New SqlClient.SqlDataAdapter(scCommand)
                        ' Populate a new dataset
                        Dim dsData As New clsDsSalesPayments
                        sdaAdaptor.Fill(dsData, "SalesPayments")
                        Return dsData
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                oTrace.Exception(tax)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Dataset counterpart of the ParamArray GetDataTableSort: the WHERE conditions from the
    ''' parameters come first, then the checked ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSalesPayments
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aryConditions As New List(Of String)
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                ' Append query parameters
                For Each scParam As SqlClient.SqlParameter In aspParams
                    ' Handle WHERE clause
                    If Not scParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    If Not IsSafeParameterName(scParam.ParameterName) Then
                        Throw New ApplicationException("Invalid parameter name. Parameter: " & scParam.ParameterName)
                    End If
                    ' Each accepted parameter adds one equality condition; the sort expression has
                    ' no part in the WHERE clause.
                    aryConditions.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                Next
                If aryConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryConditions.ToArray, " AND ")
                End If
                ' Append sort parameter
                strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdaptor As New SqlClient.SqlDataAdapter(scCommand)
                        ' Populate a new dataset
                        Dim dsData As New clsDsSalesPayments
                        sdaAdaptor.Fill(dsData, "SalesPayments")
                        Return dsData
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                oTrace.Exception(tax)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a <see cref="clsDsSalesPayments"/> containing data retrieved from the "SalesPayments" table.
    ''' <para>
    ''' The resulting DataSet will be filtered using WHERE in conjunction with the LIKE operator instead of =.
    ''' </para>
    ''' </summary>
    ''' <param name="scConnection"><inheritdoc cref="GetDataSet" select="param[@name='scConnection']"/></param>
    ''' <param name="aspParams"><inheritdoc cref="GetDataTable" select="param[@name='aspParams']"/></param>
    ''' <returns><inheritdoc cref="GetDataSet" select="returns"/></returns>
    Friend Shared Function GetDataSetLike(
        ByVal scConnection As SqlClient.SqlConnection,
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSalesPayments
        ' Dataset counterpart of GetDataTableLike: string values use LIKE and all others use =,
        ' with the result placed in the dataset's SalesPayments table.
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aryConditions As New List(Of String)
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                ' Append query parameters
                For Each scParam As SqlClient.SqlParameter In aspParams
                    ' Handle WHERE clause
                    If Not scParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    If Not IsSafeParameterName(scParam.ParameterName) Then
                        Throw New ApplicationException("Invalid parameter name. Parameter: " & scParam.ParameterName)
                    End If
                    ' An empty string is still a String, so it produces "LIKE @name", which
                    ' without wildcards matches only empty values.
                    If TypeOf scParam.Value Is String Then
                        aryConditions.Add("[" & scParam.ParameterName.Trim("@"c) & "] LIKE " & scParam.ParameterName)
                    Else
                        aryConditions.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                    End If
                Next
                If aryConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryConditions.ToArray, " AND ")
                End If
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdaptor As New SqlClient.SqlDataAdapter(scCommand)
                        ' Populate a new dataset
                        Dim dsData As New clsDsSalesPayments
                        sdaAdaptor.Fill(dsData, "SalesPayments")
                        Return dsData
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                oTrace.Exception(tax)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <inheritdoc cref="GetDataSetLike(SqlClient.SqlConnection, SqlClient.SqlParameter())"/>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSalesPayments
        ' Dataset counterpart of GetDataTableLikeSort: LIKE or = filtering per parameter value,
        ' then the checked ORDER BY.
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aryConditions As New List(Of String)
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                ' Append query parameters
                For Each scParam As SqlClient.SqlParameter In aspParams
                    ' Handle WHERE clause
                    If Not scParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    If Not IsSafeParameterName(scParam.ParameterName) Then
                        Throw New ApplicationException("Invalid parameter name. Parameter: " & scParam.ParameterName)
                    End If
                    ' Because the choice is made per value, passing "@fldPaymentID" as a Long and
                    ' some other column as a pattern string gives "[fldPaymentID] = @fldPaymentID
                    ' AND [col] LIKE @col".
                    If TypeOf scParam.Value Is String Then
                        aryConditions.Add("[" & scParam.ParameterName.Trim("@"c) & "] LIKE " & scParam.ParameterName)
                    Else
                        aryConditions.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                    End If
                Next
                If aryConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryConditions.ToArray, " AND ")
                End If
                ' Append sort parameter
                strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdaptor As New SqlClient.SqlDataAdapter(scCommand)
                        ' Populate a new dataset
                        Dim dsData As New clsDsSalesPayments
                        sdaAdaptor.Fill(dsData, "SalesPayments")
                        Return dsData
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                oTrace.Exception(tax)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a <see cref="clsDsSalesPayments"/> containing data retrieved from the "SalesPayments" table.
    ''' </summary>
    ''' <param name="scConnection"><inheritdoc cref="GetDataTable" select="param[@name='scConnection']"/></param>
    ''' <param name="lngfldSaleID">
    ''' The value to filter fldSaleID with.
    ''' </param>
    ''' <param name="lngfldPaymentID">
    ''' The value to filter fldPaymentID with.
    ''' </param>
    ''' <returns><inheritdoc cref="GetDataSet" select="returns"/></returns>
    Friend Shared Function GetDataSet(
        ByVal scConnection As SqlClient.SqlConnection,
        ByVal lngfldSaleID As Long,
        ByVal lngfldPaymentID As Long) As clsDsSalesPayments
        ' Dataset counterpart of the GetDataTable overload with two Long values, filtering on both
        ' key columns with fixed SQL.
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                ' The placeholders are written into the constant SQL, so the two AddWithValue
                ' calls below must use exactly these names.
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The Long arguments become BigInt parameters, matching the typed GetDataTable
                    ' overload.
                    scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaAdaptor As New SqlClient.SqlDataAdapter(scCommand)
                        ' Populate a new dataset
                        Dim dsData As New clsDsSalesPayments
                        sdaAdaptor.Fill(dsData, "SalesPayments")
                        Return dsData
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                oTrace.Exception(tax)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Dataset counterpart of the GetDataTableSort overload with two Long values: fixed key filter,
    ''' then the checked ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldSaleID As Long, ByVal lngfldPaymentID As Long) As clsDsSalesPayments
        Using oTrace As New TraceObject()
            Try
                Dim strSQL As String
                ' SafeOrderBy returns its input unchanged, so the caller's exact text, spacing and
                ' case included, is what follows ORDER BY.
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID ORDER BY " & SafeOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaAdaptor As New SqlClient.SqlDataAdapter(scCommand)
                        ' Populate a new dataset
                        Dim dsData As New clsDsSalesPayments
                        sdaAdaptor.Fill(dsData, "SalesPayments")
                        Return dsData
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                oTrace.Exception(tax)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

    ''' <summary>
    ''' Checks that a parameter name is a plain identifier with a leading '@'.
    ''' </summary>
    Private Shared Function IsSafeParameterName(ByVal strName As String) As Boolean
        ' Nothing is turned into an empty string, which fails the pattern, so a missing name
        ' returns False rather than throwing. "@fldSaleID" matches; "@fld Sale", "@x;y" and "@@x"
        ' do not, because after the single leading '@' only letters, digits and underscores are
        ' allowed, up to the end.
        Return Regex.IsMatch(If(strName, ""), "^@\w+$")
    End Function

    ''' <summary>
    ''' Returns the sort expression if it only lists column names with optional ASC/DESC.
    ''' </summary>
    Private Shared Function SafeOrderBy(ByVal strOrderBy As String) As String
        ' One sort item: a word optionally in square brackets, an optional second bracketable word
        ' after a dot, and an optional ASC or DESC, with surrounding spaces allowed. "fldSaleID",
        ' "[fldPaymentID] DESC" and "SalesPayments.fldSaleID ASC" each fit.
        Dim strItem As String = "\s*\[?\w+\]?(\.\[?\w+\]?)?(\s+(ASC|DESC))?\s*"
        ' The whole string must be one item followed by zero or more comma-separated items, so
        ' "fldSaleID DESC, fldPaymentID" passes, while an empty string, a trailing comma or a
        ' semicolon fails; IgnoreCase lets "desc" match as well as "DESC".
        If Not Regex.IsMatch(If(strOrderBy, ""), "^" & strItem & "(," & strItem & ")*$", RegexOptions.IgnoreCase) Then
            ' Callers call this inside their Try blocks, so this exception reaches their callers
            ' wrapped in the method-specific ApplicationException.
            Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
        End If
        ' The original string is returned, not a rebuilt one, so any passing text goes into the
        ' query exactly as supplied.
        Return strOrderBy
    End Function

End Class
